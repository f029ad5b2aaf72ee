' Rebuilds the drawn screw assembly in the CAD document from the form's current selections. First
' it deletes the previous screw, washer and nut blocks. Then, for each checked and visible part,
' it looks up the first matching row in that part's data table, copies the row into the shared
' Options array and passes the array to the part's drawing routine. Whichever block fields are set
' afterwards are collected into a new group named after Nummer, and the drawing is redrawn. Any
' runtime error jumps to one handler at the end, which shows a message box.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
#Region "Declare"
    'Verschiebe Koordinaten

    Public WithEvents tab_M2 As System.Windows.Forms.Label
    ''' <summary>
    ''' The Text of tab_M1 and tab_M2 names the DataTable in CurrentDB from which nut 1 and nut 2
    ''' are looked up.
    ''' </summary>
    Public WithEvents tab_M1 As System.Windows.Forms.Label
#End Region
#Region "Schnittstelle"
    ''' <summary>
    ''' Every call deletes and redraws all parts, so repeated calls replace the blocks rather than
    ''' add to them. Each call does, however, add one new group to the document.
    ''' </summary>
    Sub Schnittstelle()
        ' The handler label sits at the end, so a normal run also falls into it with Err.Number 0.
        ' A failure skips every remaining part and the grouping step. Examples are a Select with
        ' no matching row, which makes Dr(0) fail, or a non-numeric text field.
        On Error GoTo L0

        ' A negative overhang unchecks the lower washers and both nuts, so only the head and the
        ' upper washers can be drawn. The text is converted for the numeric comparison, and
        ' non-numeric text raises an error that ends at L0.
        If Ueberstand.Text < 0 Then
            Check_S_u1.CheckState = 0
            Check_S_u2.CheckState = 0
            Check_M_1.CheckState = 0
            Check_M_2.CheckState = 0
        End If


        Dim GLänge As Double
        Dim earray(6) As GcadVbaLib.GcadEntity

        Dim Test_Group As Boolean
        Dim Gruppieren As Boolean
        Dim Ueberstd As Double
        Dim Winkel As Double
        Dim I, J As Short
        Dim Options(320) As Object
        Dim Blatt As String
        Dim insertpoint As Object
        Dim DataT As DataTable

        GLänge = SClengh()   'Schraubenlänge berechnen

        ' The fields are cleared so that the grouping step cannot pick up blocks from an earlier
        ' call when a part is not drawn this time.
        If IsNothing(SchraubeBlock) = False Then
            SchraubeBlock.Delete()
            SchraubeBlock = Nothing
        End If
        If IsNothing(Scheibe1Block) = False Then
            Scheibe1Block.Delete()
            Scheibe1Block = Nothing
        End If
        If IsNothing(Scheibe2Block) = False Then
            Scheibe2Block.Delete()
            Scheibe2Block = Nothing
        End If
        If IsNothing(Scheibe3Block) = False Then
            Scheibe3Block.Delete()
            Scheibe3Block = Nothing
        End If
        If IsNothing(Scheibe4Block) = False Then
            Scheibe4Block.Delete()
            Scheibe4Block = Nothing
        End If
        If IsNothing(Mutter1Block) = False Then
            Mutter1Block.Delete()
            Mutter1Block = Nothing
        End If
        If IsNothing(Mutter2Block) = False Then
            Mutter2Block.Delete()
            Mutter2Block = Nothing
        End If

        ' CheckState Checked (1) and Indeterminate (2) both convert to True, and Unchecked (0)
        ' converts to False.
        Gruppieren = CInt(Check1.CheckState)
        Ueberstd = CDbl(Ueberstand.Text)
        Winkel = CDbl(Me.Winkel())       'hole Winkel
        Blatt = Text_Kopf.Text

        'Fordere die Schraubenart zur Bestellung an
        Select Case Blatt
            Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe"
                Blatt = "DIN FaBo"
            Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe"
                Blatt = "DIN FaBo"
            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                Blatt = "DIN FaSp"
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                Blatt = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                Blatt = "DIN FaSt"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                Blatt = "DIN FaStDi"
            Case "Becherschrauben"
                Blatt = "DIN Becher"
            Case "Linsenschrauben mit Innensechskant ISO 7380"
                Blatt = "DIN 7380"
        End Select
        J = InStr(1, Blatt, "DIN")
        Blatt = Mid(Blatt, J)

        '--------------------Schraubenkopf-------------------------------------------
        If Check_kopf.CheckState = 1 Then
            If GLänge > 1 Then
                ' The screw row must match the nominal size with Like, so wildcards in the combo
                ' text apply, and also the exact length from SClengh. The head is looked up only
                ' when that length exceeds 1.
                Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo.Text & "'" & " AND [#014#48] = " & GLänge
                Dr = CurrentDB.Tables(Tab_SC.Text).Select(sSuchkriterium)

                DataT = CurrentDB.Tables(Tab_SC.Text)
                For J = 2 To (DataT.Columns.Count - 1)
                    If Not Dr(0)(J).ToString = "" Then
                        ' Characters 2 to 4 of each column name give its Options index: a column
                        ' "#014#48" gives "014", so its value lands in Options(14). Columns 0 and
                        ' 1 are skipped, empty cells leave their slot unchanged, and only the
                        ' first matching row Dr(0) is read.
                        Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                    End If
                Next J

                ' SCInsert receives the grouping flag, the overhang and the angle together with
                ' the row data collected in Options.
                SCInsert(P1, P2, Winkel, Gruppieren, Ueberstd, Options)
            End If
        End If

        '--------------Unterkopfscheibe (Scheibe 1)----------------------------------------------
        For J = 1 To 318
            ' Slots 1 to 318 are reset before each part so that values from the previous part's
            ' row do not carry over. Slots 0, 319 and 320 are not reset, and the screw head
            ' section fills Options before any reset.
            Options(J) = ""
        Next J
        If (Check_S_o1.CheckState = 1 And Check_S_o1.Visible = True) Then
            ' Washers and nuts are matched on nominal size only, with no length condition.
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_S_o1.Text & "'"
            Dr = CurrentDB.Tables(tab_So1.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_So1.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J
            ' Slot 19 is normalised to the umlaut spelling before drawing; the same step follows
            ' every washer and nut lookup.
            If Options(19) = "brueniert" Then Options(19) = "brüniert"
            ' "HV" anywhere in the washer description selects ScheibeHV instead of Scheibe. The
            ' number 1 tells the routine which washer position it draws.
            If Text_S_o1.Text.IndexOf("HV") > -1 Then
                Call ScheibeHV(P1, P2, Winkel, 1, Options)
            Else
                Call Scheibe(P1, P2, Winkel, 1, Options)
            End If
        End If

        '--------------Dichtscheibe (Scheibe 2)-------------------------------------------------
        For J = 1 To 318
            Options(J) = ""
        Next J
        If (Check_S_o2.CheckState = 1 And Check_S_o2.Visible = True) Then
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_S_o2.Text & "'"
            Dr = CurrentDB.Tables(tab_So2.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_So2.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J
            If Options(19) = "brueniert" Then Options(19) = "brüniert"

            insertpoint = Common.AcDoc.Utility.PolarPoint(P1, Winkel + Math.PI, CDbl(D1.Text))
            Call Scheibe(P1, P2, Winkel, 2, Options)
        End If

        '------------------Unterkopscheibe (Scheibe 3)----------------------------------------------
        For J = 1 To 318
            Options(J) = ""
        Next J
        If (Check_S_u1.CheckState = 1 And Check_S_u1.Visible = True) Then
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_S_u1.Text & "'"
            Dr = CurrentDB.Tables(tab_Su1.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_Su1.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J
            If Options(19) = "brueniert" Then Options(19) = "brüniert"
            If Text_S_u1.Text.IndexOf("HV") > -1 Then
                Call ScheibeHV(P1, P2, Winkel, 3, Options)
            Else
                Call Scheibe(P1, P2, Winkel, 3, Options)
            End If
        End If

        '------------Dichscheibe (Scheibe 4)-----------------------------------------------------
        For J = 1 To 318
            Options(J) = ""
        Next J
        If (Check_S_u2.CheckState = 1 And Check_S_u2.Visible = True) Then
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_S_u2.Text & "'"
            Dr = CurrentDB.Tables(tab_Su2.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_Su2.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J
            If Options(19) = "brueniert" Then Options(19) = "brüniert"
            ' When D3 still shows the text "D3", it is set to 0 so the CDbl calls here and in the
            ' nut sections do not fail.
            If D3.Text = "D3" Then D3.Text = 0
            insertpoint = Common.AcDoc.Utility.PolarPoint(P2, Winkel, CDbl(D3.Text))
            Call Scheibe(P1, P2, Winkel, 4, Options)
        End If
        '-------------Mutter 1 -----------------------------------------------------------
        For J = 1 To 318
            Options(J) = ""
        Next J
        If Check_M_1.CheckState = 1 And Check_M_1.Visible = True Then
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_M_1.Text & "'"
            Dr = CurrentDB.Tables(tab_M1.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_M1.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J
            If Options(19) = "brueniert" Then Options(19) = "brüniert"

            If D3.Text = "D3" Then D3.Text = 0
            ' Nut 1 lies along the screw axis beyond P2, at the sum of D3 and D4. For example, D3
            ' = 2 and D4 = 8 place it 10 units from P2 in direction Winkel. The value 5 is its
            ' position number for Mutter_zeich.
            insertpoint = Common.AcDoc.Utility.PolarPoint(P2, Winkel, CDbl(D3.Text) + CDbl(D4.Text))
            Call Mutter_zeich(Options, insertpoint, Winkel, 5) 'Anzeichnen der Mutter
        End If

        '-------------------Mutter 2-------------------------------
        For J = 1 To 318
            Options(J) = ""
        Next J
        If Check_M_2.CheckState = 1 And Check_M_2.Visible = True Then
            Dim sSuchkriterium As String = "[#003#48] Like " & "'" & nenncombo_M_2.Text & "'"
            Dr = CurrentDB.Tables(tab_M2.Text).Select(sSuchkriterium)

            DataT = CurrentDB.Tables(tab_M2.Text)
            For J = 2 To (DataT.Columns.Count - 1)
                If Not Dr(0)(J).ToString = "" Then
                    Options(CShort(Mid(DataT.Columns(J).ColumnName, 2, 3))) = Dr(0)(J)
                End If
            Next J

            If Options(19) = "brueniert" Then Options(19) = "brüniert"

            If D3.Text = "D3" Then D3.Text = 0
            ' Nut 2 is stacked after nut 1 by adding D5. With D5 = 6 in the example above, it
            ' lands 16 units from P2 and uses position number 6.
            insertpoint = Common.AcDoc.Utility.PolarPoint(P2, Winkel, CDbl(D3.Text) + CDbl(D4.Text) + CDbl(D5.Text))
            Call Mutter_zeich(Options, insertpoint, Winkel, 6) 'Anzeichnen der Mutter
        End If

        '-----------bilden einer Gruppe aus allen Objekten----------------------------------------

        For J = 1 To 318
            Options(J) = ""
        Next J

        'Fassen aller Zeichnungselemente in einer Gruppe
        I = -1
        If IsNothing(SchraubeBlock) = False Then
            I = I + 1
            earray(I) = SchraubeBlock
        End If

        If IsNothing(Scheibe1Block) = False Then
            I = I + 1
            earray(I) = Scheibe1Block
        End If
        If IsNothing(Scheibe2Block) = False Then
            I = I + 1
            earray(I) = Scheibe2Block
        End If
        If IsNothing(Scheibe3Block) = False Then
            I = I + 1
            earray(I) = Scheibe3Block
        End If
        If IsNothing(Scheibe4Block) = False Then
            I = I + 1
            earray(I) = Scheibe4Block
        End If
        If IsNothing(Mutter1Block) = False Then
            I = I + 1
            earray(I) = Mutter1Block
        End If
        If IsNothing(Mutter2Block) = False Then
            I = I + 1
            earray(I) = Mutter2Block
        End If

        'Prüfen, ob Gruppe bereits existiert
        Dim Group As Object
        ' An existing group with the name "SC_" & Nummer forces a timestamped name below. If that
        ' group is also empty it is deleted, but Test_Group still becomes True.
        For Each Group In Common.AcDoc.Groups
            If Group.name = "SC_" & Nummer Then
                If Common.AcDoc.Groups.Item("SC_" & Nummer).Count = 0 Then
                    Common.AcDoc.Groups.Item("SC_" & Nummer).Delete()
                End If
                Test_Group = True
            End If
        Next

        'Wenn test_Group true festlegen dass trotzdem neue Gruppe angelegt wird
        If Test_Group = True Then
            ' Fix(Timer) appends the whole seconds since midnight, giving a name such as
            ' "SC_3_45296" that differs from the existing group's name.
            Kombination = Common.AcDoc.Groups.Add("SC_" & CStr(Nummer) & "_" & CStr(Fix(Timer)))
        Else
            Kombination = Common.AcDoc.Groups.Add("SC_" & CStr(Nummer))
        End If

        ' harray has I + 1 slots, so only the filled part of earray is passed to AppendItems. With
        ' I = -1 it is an empty array.
        Dim harray(I) As GcadVbaLib.GcadEntity
        If I >= 0 Then
            For J = 0 To I
                harray(J) = earray(J)
            Next J
        End If
        Kombination.AppendItems(harray)
        TestN()
        ' vbCr ends the command line so that the redraw command executes.
        Common.AcDoc.SendCommand("_redrawall" & vbCr)
L0:
        ' This point is reached on success and on error alike. Only a nonzero error number shows
        ' the message, and Err.Clear resets the error state so that a later call starts clean.
        Select Case Err.Number
            Case Is <> 0
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Schnittstelle")
                Err.Clear()
        End Select
    End Sub
#End Region
End Class
