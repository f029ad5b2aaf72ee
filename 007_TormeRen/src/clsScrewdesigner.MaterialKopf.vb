' Reacts to a material chosen for the screw head or for one of the stages o1, o2, u1, u2, m1 and
' m2 by filling that stage's surface-treatment list from the in-memory hira table and preselecting
' a treatment. The stage text is looked up alone first. The four characters at position 7 of the
' matched row's second column decide whether the stage's controls are reset and evaluated, whether
' the head's controls are reset instead, or whether evaluation is skipped. A second lookup
' combines the stage text with the requested material, and each matching row yields one list
' entry. Control moves by GoTo between labels, the shared fields stufe, DWish and AllLoaded2 carry
' state, and any runtime error ends the Sub silently.
Imports ANT_Trans.DataIniClass
Imports ANT_CheckReg.clsHoleRequest
Imports ANT_CheckReg.clsHoleResponse
Imports TELVOVAN_Lib.clsPrint


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When q is True, the reset and the first lookup are skipped and the head material in
    ''' MaterialKopf is used directly. Being ByRef, q could be written back to the caller, but this
    ''' Sub never assigns it.
    ''' </summary>
    Public Sub MaterialKopfN(Optional ByRef q As Boolean = False)
        ' Every runtime error jumps to fehler, where it is cleared and the Sub exits. An empty
        ' result from a Select followed by indexing row 0 therefore ends the Sub without any
        ' message.
        On Error GoTo fehler

        Dim Stuck, Einde, Behandl As String
        Dim b, c As Object
        Dim j As Integer
        Dim MaterialAngefordert As String = ""

        Dim Bedingung As String
        Dim Status As String
        Dim iCou As Short
        Dim iCount As Integer

        Dim Wert1 As String
        Dim Wert5 As String
        Wert1 = ""
        Einde = ""

        ' When NewIn is False, DWish takes the nominal-size text of the combo box that belongs to
        ' the current stage. Any stufe value not listed here leaves DWish unchanged.
        If Not NewIn Then

            'Freie Eingabe?
            Select Case stufe

                Case ""
                    DWish = Me.nenncombo.Text

                Case "o1"
                    DWish = Me.nenncombo_S_o1.Text

                Case "o2"
                    DWish = Me.nenncombo_S_o2.Text

                Case "u1"
                    DWish = Me.nenncombo_S_u1.Text

                Case "u2"
                    DWish = Me.nenncombo_S_u2.Text

                Case "m1"
                    DWish = Me.nenncombo_M_1.Text

                Case "m2"
                    DWish = Me.nenncombo_M_2.Text

            End Select

        End If

        ' With q set, only the head material is taken. For a non-empty stufe, Einde is still empty
        ' at Bauteil, so the search pattern then starts with "*, ".
        If q Then
            MaterialAngefordert = MaterialKopf.Text

            GoTo Bauteil
        Else

            ListView.Enabled = False
            Einf_Oben.Enabled = False
            Einf_Unten.Enabled = False

            ' Wert1 becomes a LIKE pattern with * on both sides, so any textl that contains the
            ' stage's text matches. For example, a stage text of M6 gives *M6*.
            Select Case stufe
                Case ""
                    Wert1 = "*" & Text_Kopf.Text & "*"
                    If Me.nenncombo.Visible = True Then
                        DWish = Me.nenncombo.Text
                    End If

                Case "o1"
                    Wert1 = "*" & Me.Text_S_o1.Text & "*"

                Case "o2"
                    Wert1 = "*" & Me.Text_S_o2.Text & "*"

                Case "u1"
                    Wert1 = "*" & Me.Text_S_u1.Text & "*"

                Case "u2"
                    Wert1 = "*" & Me.Text_S_u2.Text & "*"

                Case "m1"
                    Wert1 = "*" & Me.Text_M_1.Text & "*"

                Case "m2"
                    Wert1 = "*" & Me.Text_M_2.Text & "*"

            End Select

            ' Single quotes are doubled so the text can sit inside the quoted literal of the
            ' DataTable filter. Only rows with aktiv = true take part.
            Wert5 = "textl like '" & Replace(Wert1, "'", "''") & "' and aktiv = true"
            Dr = CurrentDB.Tables.Item("hira").Select(Wert5)
            ' Mid takes the four characters from position 7, which is the second
            ' backslash-separated group of a value shaped like the Status strings below. For
            ' "\0001\0004\0004\0007", position 1 is the backslash, positions 2 to 5 are 0001,
            ' position 6 is a backslash, and positions 7 to 10 give 0004.
            Bedingung = Mid(CType(Dr(0).Item(1), String), 7, 4)

            Select Case Bedingung
                Case "0002", "0001", "0005", "0009", "0004"
                    ' The loop builds "\0001\0004\0004\0004" through "\0001\0004\0004\0007". If
                    ' the first row's hira column equals any of these, the stage-specific reset at
                    ' auswerten runs instead of the head reset below.
                    For j = 4 To 7
                        Status = "\0001\0004\0004\000" & j
                        If Dr(0).Item("hira") = Status Then GoTo auswerten
                    Next

                    ' When none of the four values matched, the head's controls are reset whatever
                    ' the stage is. The surface and nominal-size combos are emptied and hidden,
                    ' placeholders are written, Laenge is hidden, and the head material becomes
                    ' the requested material.
                    Me.MaterialKopf.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberflkopf.Visible = False
                    Me.nenncombo.Visible = False
                    oberflkopf.Items.Clear()
                    AllLoaded2 = False
                    oberflkopf.Text = "Oberfläche"
                    oberflkopf.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo.Items.Clear()
                    nenncombo.Text = "Nennmass"
                    AllLoaded2 = True
                    Laenge.Visible = False
                    MaterialAngefordert = MaterialKopf.Text
                    GoTo Bauteil

                ' These two codes always go to the stage-specific reset without checking the
                ' Status values.
                Case "0007", "0003"
                    GoTo auswerten

                ' Any other code goes to Bauteil with MaterialAngefordert still empty, so the
                ' check there ends the Sub before the second lookup.
                Case Else
                    GoTo Bauteil

            End Select

' Each case resets the current stage's material colour, hides and empties its surface and
' nominal-size combos, and writes placeholder texts. It then remembers the stage's material as the
' requested material and the stage's text in Einde for the combined search.
auswerten:

            ' A stufe of "" has no case here. Reaching this point for the head stage leaves
            ' MaterialAngefordert empty, and the Sub then ends at Bauteil.
            Select Case stufe

                Case "m1"

                    Me.Material_M_1.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_M_1.Visible = False
                    Me.nenncombo_M_1.Visible = False
                    oberfl_M_1.Items.Clear()
                    AllLoaded2 = False
                    oberfl_M_1.Text = "Oberfläche"
                    oberfl_M_1.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_M_1.Items.Clear()
                    nenncombo_M_1.Text = "Nennmass"
                    AllLoaded2 = True
                    MaterialAngefordert = Me.Material_M_1.Text
                    Einde = Me.Text_M_1.Text

                Case "m2"

                    Me.Material_M_2.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_M_2.Visible = False
                    Me.nenncombo_M_2.Visible = False
                    oberfl_M_2.Items.Clear()
                    AllLoaded2 = False
                    oberfl_M_2.Text = "Oberfläche"
                    oberfl_M_2.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_M_2.Items.Clear()
                    nenncombo_M_2.Text = "Nennmass"
                    AllLoaded2 = True
                    MaterialAngefordert = Me.Material_M_2.Text
                    Einde = Me.Text_M_2.Text

                Case "o1"

                    Me.Material_S_o1.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_S_o1.Visible = False
                    Me.nenncombo_S_o1.Visible = False
                    oberfl_S_o1.Items.Clear()
                    AllLoaded2 = False
                    oberfl_S_o1.Text = "Oberfläche"
                    oberfl_S_o1.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_S_o1.Items.Clear()
                    nenncombo_S_o1.Text = "Nennmass"
                    AllLoaded2 = True
                    MaterialAngefordert = Me.Material_S_o1.Text
                    Einde = Me.Text_S_o1.Text

                Case "o2"

                    Me.Material_S_o2.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_S_o2.Visible = False
                    Me.nenncombo_S_o2.Visible = False
                    oberfl_S_o2.Items.Clear()
                    AllLoaded2 = False
                    oberfl_S_o2.Text = "Oberfläche"
                    AllLoaded2 = True
                    oberfl_S_o2.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_S_o2.Items.Clear()
                    MaterialAngefordert = Me.Material_S_o2.Text
                    Einde = Me.Text_S_o2.Text

                Case "u1"

                    Me.Material_S_u1.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_S_u1.Visible = False
                    Me.nenncombo_S_u1.Visible = False
                    oberfl_S_u1.Items.Clear()
                    AllLoaded2 = False
                    oberfl_S_u1.Text = "Oberfläche"
                    AllLoaded2 = True
                    oberfl_S_u1.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_S_u1.Items.Clear()
                    MaterialAngefordert = Me.Material_S_u1.Text
                    Einde = Me.Text_S_u1.Text

                Case "u2"

                    Me.Material_S_u2.BackColor = Drawing.ColorTranslator.FromOle(Weiss)
                    Me.oberfl_S_u2.Visible = False
                    Me.nenncombo_S_u2.Visible = False
                    oberfl_S_u2.Items.Clear()
                    AllLoaded2 = False
                    oberfl_S_u2.Text = "Oberfläche"
                    AllLoaded2 = True
                    oberfl_S_u2.BackColor = Drawing.ColorTranslator.FromOle(Gelb)
                    nenncombo_S_u2.Items.Clear()
                    MaterialAngefordert = Me.Material_S_u2.Text
                    Einde = Me.Text_S_u2.Text

            End Select

        End If
' Both the q path and the first lookup meet here. From this point MaterialAngefordert must hold
' the material to search for.
Bauteil:

        ' An empty material jumps to fehler with Err.Number 0, so the handler falls through to End
        ' Sub and nothing is filled.
        If MaterialAngefordert = "" Then GoTo fehler

        ' A material beginning with Stahl loses its first six characters, which are the word and
        ' the following character. For example, "Stahl 8.8" has length 9, which is more than 6,
        ' and Mid from 7 gives "8.8". "Stahl" on its own stays unchanged.
        If InStr(1, MaterialAngefordert, "Stahl") = 1 Then
            If Len(MaterialAngefordert) > 6 Then
                MaterialAngefordert = Mid(MaterialAngefordert, 7)
            End If
        End If

        ' The head uses Text_Kopf, and the other stages use the text saved in Einde at auswerten.
        ' The material follows after ", ", matching the comma-separated layout of textl.
        If stufe = "" Then
            Wert1 = "*" & Text_Kopf.Text & ", " & MaterialAngefordert & "*"
        End If

        If stufe <> "" Then
            Wert1 = "*" & Einde & ", " & MaterialAngefordert & "*"
        End If

        Wert5 = "textl like '" & Replace(Wert1, "'", "''") & "' and aktiv = true"
        Dr = CurrentDB.Tables.Item("hira").Select(Wert5)
        ' The same four-character code from position 7 is read again, now from the first row of
        ' the combined search, to choose how the surface list is filled.
        Bedingung = Mid(CType(Dr(0).Item(1), String), 7, 4)

        Select Case Bedingung
            Case "0002", "0001", "0005", "0009", "0004"
                ' Here the comparison uses column index 1 rather than the column named hira. A
                ' match sends the rows to the stage-specific list filling at auswerten1.
                For j = 4 To 7
                    Status = "\0001\0004\0004\000" & j
                    If Dr(0).Item(1) = Status Then GoTo auswerten1
                Next

                Dim z As Integer = 0

                ' Each matching row adds one entry to the head's surface combo, which was emptied
                ' by the head reset. Duplicate texts are added as often as they occur.
                For z = 0 To Dr.Count - 1
                    MaterialAngefordert = CStr(Dr(z).Item("textl"))
                    ' b is the position of the first comma and c is the position of the next comma
                    ' after it. For "A, B, C", b is 2 and c is 5, and Mid from c + 2 = 7 gives
                    ' "C", skipping the comma and the space.
                    b = InStr(1, MaterialAngefordert, ",")
                    c = InStr(b + 1, MaterialAngefordert, ",")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        ' With fewer than two commas, c is 0 and the entry becomes "ohne
                        ' Behandlung". When there is no comma at all, b is 0, the second search
                        ' starts at position 1, and it also finds nothing.
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberflkopf.Items.Add(MaterialAngefordert)
                Next

                ' The head list becomes visible only after it has been filled, and then the
                ' preselection at Texte runs.
                Me.oberflkopf.Visible = True
                GoTo Texte

            Case "0007", "0003"
                GoTo auswerten1

            ' Other codes skip list filling, so the preselection below works on whatever the combo
            ' already contains.
            Case Else
                GoTo Texte

        End Select


' The same comma parsing fills the surface combo of the current stage and then shows it. For stufe
' "", no case applies and nothing is filled.
auswerten1:

        Select Case stufe
            Case "m1"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    ' m1 and m2 search for ", " instead of a bare comma. A comma without a
                    ' following space is therefore not counted as a separator for these two
                    ' stages.
                    b = InStr(1, MaterialAngefordert, ", ")
                    c = InStr(b + 1, MaterialAngefordert, ", ")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_M_1.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_M_1.Visible = True

            Case "m2"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    b = InStr(1, MaterialAngefordert, ", ")
                    c = InStr(b + 1, MaterialAngefordert, ", ")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_M_2.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_M_2.Visible = True

            Case "o1"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    b = InStr(1, MaterialAngefordert, ",")
                    c = InStr(b + 1, MaterialAngefordert, ",")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_S_o1.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_S_o1.Visible = True

            Case "o2"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    b = InStr(1, MaterialAngefordert, ",")
                    c = InStr(b + 1, MaterialAngefordert, ",")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_S_o2.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_S_o2.Visible = True

            Case "u1"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    b = InStr(1, MaterialAngefordert, ",")
                    c = InStr(b + 1, MaterialAngefordert, ",")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_S_u1.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_S_u1.Visible = True

            Case "u2"
                For iCount = 0 To Dr.Count - 1
                    MaterialAngefordert = Dr(iCount).Item("textl")
                    b = InStr(1, MaterialAngefordert, ",")
                    c = InStr(b + 1, MaterialAngefordert, ",")
                    If c > 0 Then
                        MaterialAngefordert = Mid(MaterialAngefordert, c + 2)
                    Else
                        MaterialAngefordert = "ohne Behandlung"
                    End If
                    Me.oberfl_S_u2.Items.Add(MaterialAngefordert)
                Next
                Me.oberfl_S_u2.Visible = True

        End Select

' Chooses the treatment to preselect, Stuck, and the value actually written to the combo, Einde.
' An exact match in the list is used as is, and otherwise Turnier picks the value from the combo
' and Stuck.
Texte:       'Behandlungswahl

        ' Einde still holds the stage text from auswerten, so it is cleared before it is reused as
        ' the result.
        Einde = ""
        Stuck = ""

        Select Case stufe

            Case ""

                ' The head default is "verzinkt-blau" for materials starting with Stahl and "ohne
                ' Behandlung" for materials starting with A. The A test runs second and wins if
                ' both apply. Any other material leaves Stuck empty.
                If Mid(MaterialKopf.Text, 1, 5) = "Stahl" Then
                    Stuck = "verzinkt-blau"
                End If

                If Mid(MaterialKopf.Text, 1, 1) = "A" Then
                    Stuck = "ohne Behandlung"
                End If

                ' The loop scans every entry rather than stopping at the first match. The result
                ' is the same, since only an exactly equal text is copied.
                For iCou = 0 To Me.oberflkopf.Items.Count - 1
                    If Me.oberflkopf.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If
                Next

                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberflkopf, Stuck)
                End If

                ' AllLoaded2 is False only while the text is assigned, so code that checks the
                ' flag sees False during that change and True afterwards.
                AllLoaded2 = False
                oberflkopf.Text = Einde
                AllLoaded2 = True

                ' Only the head, m1 and m2 call a follow-up routine after setting the text. o1,
                ' o2, u1 and u2 do not.
                Call oberflkopfN()

            Case "o1"

                ' The upper and lower side stages are paired, o1 with u1 and o2 with u2. A stage
                ' first copies its partner's treatment when both materials share a first character
                ' and the partner's surface combo is visible.
                If Mid(Me.Material_S_o1.Text, 1, 1) = Mid(Material_S_u1.Text, 1, 1) Then
                    If Me.oberfl_S_u1.Visible = True Then
                        Stuck = oberfl_S_u1.Text
                    End If
                End If

                If Stuck = "" Then

                    ' The second source is the head's treatment, taken under the same
                    ' first-character and visibility rule. It is only consulted when the partner
                    ' gave nothing.
                    If Mid(Me.Material_S_o1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                        If Me.oberflkopf.Visible = True Then
                            Stuck = Me.oberflkopf.Text
                        End If
                    End If

                End If

                ' The last fallback uses the first two characters of the material, compared
                ' without regard to case. "ST" gives "verzinkt-blau", and anything else, including
                ' an empty material, gives "ohne Behandlung".
                If Stuck = "" Then

                    Behandl = UCase(Mid(Material_S_o1.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If

                For iCou = 0 To Me.oberfl_S_o1.Items.Count - 1

                    If Me.oberfl_S_o1.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If

                Next

                ' Einde stays empty only when no list entry equals Stuck, and then Turnier
                ' supplies the text to write.
                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_S_o1, Stuck)
                End If

                AllLoaded2 = False
                oberfl_S_o1.Text = Einde
                AllLoaded2 = True


            Case "o2"

                If Mid(Me.Material_S_o2.Text, 1, 1) = Mid(Material_S_u2.Text, 1, 1) Then
                    If Me.oberfl_S_u2.Visible = True Then
                        Stuck = Me.oberfl_S_u2.Text
                    End If
                End If

                If Stuck = "" Then

                    If Mid(Me.Material_S_o2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                        If Me.oberflkopf.Visible = True Then
                            Stuck = Me.oberflkopf.Text
                        End If
                    End If

                End If

                If Stuck = "" Then
                    Behandl = UCase(Mid(Material_S_o2.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If

                For iCou = 0 To Me.oberfl_S_o2.Items.Count - 1

                    If Me.oberfl_S_o2.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If

                Next

                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_S_o2, Stuck)
                End If

                AllLoaded2 = False
                oberfl_S_o2.Text = Einde
                AllLoaded2 = True

            Case "u1"

                If Mid(Me.Material_S_o1.Text, 1, 1) = Mid(Me.Material_S_u1.Text, 1, 1) Then
                    If Me.oberfl_S_o1.Visible = True Then
                        Stuck = Me.oberfl_S_o1.Text
                    End If
                End If

                If Stuck = "" Then

                    If Mid(Me.Material_S_u1.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                        If Me.oberflkopf.Visible = True Then
                            Stuck = Me.oberflkopf.Text
                        End If
                    End If

                End If

                If Stuck = "" Then

                    Behandl = UCase(Mid(Me.Material_S_u1.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If


                For iCou = 0 To Me.oberfl_S_u1.Items.Count - 1

                    If Me.oberfl_S_u1.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If

                Next

                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_S_u1, Stuck)
                End If

                AllLoaded2 = False
                oberfl_S_u1.Text = Einde
                AllLoaded2 = True

            Case "u2"

                If Mid(Me.Material_S_o2.Text, 1, 1) = Mid(Me.Material_S_u2.Text, 1, 1) Then
                    If Me.oberfl_S_o2.Visible = True Then
                        Stuck = Me.oberfl_S_o2.Text
                    End If
                End If

                If Stuck = "" Then

                    If Mid(Me.Material_S_u2.Text, 1, 1) = Mid(MaterialKopf.Text, 1, 1) Then
                        If Me.oberflkopf.Visible = True Then
                            Stuck = Me.oberflkopf.Text
                        End If
                    End If

                End If

                If Stuck = "" Then

                    Behandl = UCase(Mid(Me.Material_S_u2.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If

                For iCou = 0 To Me.oberfl_S_u2.Items.Count - 1

                    If Me.oberfl_S_u2.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If
                Next


                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_S_u2, Stuck)
                End If
                AllLoaded2 = False
                oberfl_S_u2.Text = Einde
                AllLoaded2 = True

            ' For m1, Einde and Stuck are cleared again even though Texte already cleared them.
            ' The head is checked first, then m2.
            Case "m1"
                Einde = ""
                Stuck = ""

                If Mid(Me.MaterialKopf.Text, 1, 1) = Mid(Me.Material_M_1.Text, 1, 1) Then
                    If oberflkopf.Visible = True Then
                        Stuck = Me.oberflkopf.Text
                    End If
                End If

                ' This check runs even when the head already supplied a value. When m2 matches,
                ' its treatment overwrites the head's, so m2 takes priority over the head.
                If Mid(Me.Material_M_2.Text, 1, 1) = Mid(Me.Material_M_1.Text, 1, 1) Then
                    If oberfl_M_2.Visible = True Then
                        Stuck = Me.oberfl_M_2.Text
                    End If
                End If

                If Stuck = "" Then

                    Behandl = UCase(Mid(Me.Material_M_1.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If

                For iCou = 0 To Me.oberfl_M_1.Items.Count - 1

                    If Me.oberfl_M_1.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If

                Next

                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_M_1, Stuck)
                End If

                AllLoaded2 = False
                oberfl_M_1.Text = Einde
                AllLoaded2 = True
                Call oberfl_M_1N()

            Case "m2"
                Einde = ""
                Stuck = ""

                If Mid(Me.MaterialKopf.Text, 1, 1) = Mid(Me.Material_M_2.Text, 1, 1) Then
                    If oberflkopf.Visible = True Then
                        Stuck = Me.oberflkopf.Text
                    End If
                End If

                ' m2 mirrors m1, with m1 overriding the head when both share m2's first character.
                If Mid(Me.Material_M_1.Text, 1, 1) = Mid(Me.Material_M_2.Text, 1, 1) Then
                    If oberfl_M_1.Visible = True Then
                        Stuck = Me.oberfl_M_1.Text
                    End If
                End If

                If Stuck = "" Then

                    Behandl = UCase(Mid(Me.Material_M_2.Text, 1, 2))

                    If Behandl = "ST" Then
                        Stuck = "verzinkt-blau"
                    Else
                        Stuck = "ohne Behandlung"
                    End If

                End If

                For iCou = 0 To Me.oberfl_M_2.Items.Count - 1

                    If Me.oberfl_M_2.Items.Item(iCou).ToString = Stuck Then
                        Einde = Stuck
                    End If

                Next

                If Einde = "" Then
                    Einde = Me.Turnier(Me.oberfl_M_2, Stuck)
                End If

                AllLoaded2 = False
                oberfl_M_2.Text = Einde
                AllLoaded2 = True
                Call oberfl_M_2N()

        End Select


' The normal path also reaches this label by falling through. Err.Number is then 0, no case action
' runs, and the Sub ends.
fehler:
        ' For a non-zero error the error is cleared before exiting, so the caller sees no error.
        ' Controls already changed keep their partial state.
        Select Case Err.Number
            Case 0
            Case Else
                Err.Clear()
                Exit Sub
        End Select

    End Sub


End Class
