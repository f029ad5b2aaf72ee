' Rebuilds a screw assembly drawing in the open ZWCAD document from the choices made in this
' control. It first deletes the head, washer and nut blocks left from the previous run. Then, for
' each part that is checked and visible, it looks up a row in its CurrentDB table by nominal size.
' It copies that row into the Werte array, using the number encoded in each column name as the
' index, and passes the array to the drawing routine for that part. Afterwards, whichever of the
' seven block fields are set are collected into one new group named from Nummer, and the view is
' redrawn.
Imports System.Math

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Eigenschaften"


#End Region


#Region "Methoden"

    ''' <summary>
    ''' The order matters: old blocks are deleted and reset to Nothing before drawing, because the
    ''' same fields are read at the end to build the group, and stale blocks would otherwise join
    ''' it.
    ''' </summary>
    Public Sub Schnittstelle()

        Dim i As Short
        Dim Found As Boolean
        Dim Objekt As Object
        Dim AnzahlObjekt As Short
        ' Seven slots (0 to 6), one for each block field, so AnzahlObjekt can never pass 6.
        Dim Array_teil_Groups(6) As ZWCAD.ZcadEntity
        ' Indexed by the three-digit number taken from column names; only slots 1 to 318 are
        ' cleared between parts.
        Dim Werte(320) As Object
        Dim Laenge As Double

        ' Any runtime error jumps to ErrorHandler and skips the remaining parts, the grouping and
        ' the redraw. For example, if no row matches a filter, reading Dr(0) raises an error.
        On Error GoTo ErrorHandler

        ' The text is converted implicitly to a number. A negative overhang unchecks both lower
        ' washers and both nuts before their check boxes are read below, so those parts are not
        ' drawn.
        If Ueberstand.Text < 0 Then
            Check_S_u1.CheckState = CheckState.Unchecked
            Check_S_u2.CheckState = CheckState.Unchecked
            Check_M_1.CheckState = CheckState.Unchecked
            Check_M_2.CheckState = CheckState.Unchecked
        End If

        Laenge = SClengh()

        '-------------------------------------
        If Not SchraubeBlock Is Nothing Then
            ' Setting the field to Nothing keeps a part that is not redrawn this time out of the
            ' new group.
            SchraubeBlock.Delete()
            SchraubeBlock = Nothing
        End If

        If Not Scheibe1Block Is Nothing Then
            Scheibe1Block.Delete()
            Scheibe1Block = Nothing
        End If

        If Not Scheibe2Block Is Nothing Then
            Scheibe2Block.Delete()
            Scheibe2Block = Nothing
        End If

        If Not Scheibe3Block Is Nothing Then
            Scheibe3Block.Delete()
            Scheibe3Block = Nothing
        End If

        If Not Scheibe4Block Is Nothing Then
            Scheibe4Block.Delete()
            Scheibe4Block = Nothing
        End If

        If Not Mutter1Block Is Nothing Then
            Mutter1Block.Delete()
            Mutter1Block = Nothing
        End If

        If Not Mutter2Block Is Nothing Then
            Mutter2Block.Delete()
            Mutter2Block = Nothing
        End If
        '-------------------------------------
        '------------------------------


        Dim teil_Groups() As ZWCAD.ZcadEntity
        Dim DR_SC As Data.DataRow()
        Dim DT_SC As Data.DataTable
        Dim DR_So1 As Data.DataRow()
        Dim DT_So1 As Data.DataTable
        Dim DR_So2 As Data.DataRow()
        Dim DT_So2 As Data.DataTable
        Dim DR_Su1 As Data.DataRow()
        Dim DT_Su1 As Data.DataTable
        Dim DR_Su2 As Data.DataRow()
        Dim DT_Su2 As Data.DataTable
        Dim DR_M1 As Data.DataRow()
        Dim DT_M1 As Data.DataTable
        Dim DR_M2 As Data.DataRow()
        Dim DT_M2 As Data.DataTable

        Dim ID_Check As Boolean
        Dim St As String
        Dim U As Double
        Dim Win As Double
        Dim Name As String

        ' Unchecked becomes False; Checked and Indeterminate both become True.
        ID_Check = Check1.CheckState
        U = Ueberstand.Text
        Win = Winkel()
        Name = Text_Kopf.Text

        ' Display titles listed here are mapped to short keys starting with "DIN"; any other title
        ' keeps its text.
        Select Case Name
            Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe"
                Name = "DIN FaBo"
            Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe"
                Name = "DIN FaBo"
            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                Name = "DIN FaSp"
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                Name = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                Name = "DIN FaSt"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                Name = "DIN FaStDi"
            Case "Becherschrauben"
                Name = "DIN Becher"
            Case "Linsenschrauben mit Innensechskant ISO 7380"
                Name = "DIN 7380"
        End Select

        Dim K As Int16
        ' Drops everything before the first "DIN". For example, "Sechskantschraube DIN 933" gives
        ' K = 19 and Name "DIN 933".
        K = InStr(1, Name, "DIN")
        Name = Mid(Name, K)

        If Check_kopf.CheckState = CheckState.Checked Then

            If Laenge > 1 Then
                'Schraubenkopf
                St = "[#003#48] Like '" & Replace(nenncombo.Text, "'", "''")
                ' The head row must also match the computed length exactly, via column [#014#48].
                St = St & "' AND [#014#48] = " & Laenge
                Dr = CurrentDB.Tables(Tab_SC.Text).Select(St)

                DT_SC = CurrentDB.Tables(Tab_SC.Text)

                ' Columns 0 and 1 are skipped. For the rest, characters 2 to 4 of the name give
                ' the slot: "#019#48" gives "019", which becomes Werte(19). Empty cells are
                ' skipped, so that slot keeps its cleared value.
                For i = 2 To DT_SC.Columns.Count - 1
                    If Dr(0).Item(i).ToString <> "" Then
                        Werte(CShort(Mid(DT_SC.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                    End If
                Next i

                ' The head is only drawn when Laenge is greater than 1; otherwise no head row is
                ' looked up at all.
                SCInsert(P1, P2, Win, ID_Check, U, Werte)
            End If
        End If


        ' Clears the head values so they cannot carry over into the washer row below.
        For i = 1 To 318
            Werte(i) = ""
        Next i

        ' A hidden part is skipped even when it is checked. The number passed to the drawing
        ' routine (1 to 4) identifies the washer position.
        If Check_S_o1.CheckState = CheckState.Checked And Check_S_o1.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_S_o1.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_So1.Text).Select(St)
            DT_So1 = CurrentDB.Tables(tab_So1.Text)

            For i = 2 To DT_So1.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_So1.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            ' Normalises the spelling of the finish in slot 19 before drawing.
            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"
            ' A description containing "HV" switches to the HV washer routine. Only positions 1
            ' and 3 make this check.
            If Text_S_o1.Text.IndexOf("HV") > -1 Then
                ScheibeHV(P1, P2, Win, 1, Werte)
            Else
                Scheibe(P1, P2, Win, 1, Werte)
            End If

        End If


        For i = 1 To 318
            Werte(i) = ""
        Next i

        If Check_S_o2.CheckState = CheckState.Checked And Check_S_o2.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_S_o2.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_So2.Text).Select(St)
            DT_So2 = CurrentDB.Tables(tab_So2.Text)

            For i = 2 To DT_So2.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_So2.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"

            'Scheibe setzen
            Objekt = Common.AcDoc.Utility.PolarPoint(P1, Win + PI, CDbl(D1.Text))
            ' Position 2 is always drawn with the plain washer routine, whatever its description.
            Scheibe(P1, P2, Win, 2, Werte)

        End If
        For i = 1 To 318
            Werte(i) = ""
        Next i

        If Check_S_u1.CheckState = CheckState.Checked And Check_S_u1.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_S_u1.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_Su1.Text).Select(St)
            DT_Su1 = CurrentDB.Tables(tab_Su1.Text)

            For i = 2 To DT_Su1.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_Su1.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"

            If Text_S_u1.Text.IndexOf("HV") > -1 Then
                ScheibeHV(P1, P2, Win, 3, Werte)
            Else
                Scheibe(P1, P2, Win, 3, Werte)
            End If

        End If
        For i = 1 To 318
            Werte(i) = ""
        Next i

        If Check_S_u2.CheckState = CheckState.Checked And Check_S_u2.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_S_u2.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_Su2.Text).Select(St)
            DT_Su2 = CurrentDB.Tables(tab_Su2.Text)

            For i = 2 To DT_Su2.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_Su2.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"

            ' The placeholder text "D3" is written back as "0" so CDbl can convert it. This also
            ' changes what the text box shows.
            If D3.Text = "D3" Then D3.Text = "0"
            Objekt = Common.AcDoc.Utility.PolarPoint(P2, Win, CDbl(D3.Text))
            Scheibe(P1, P2, Win, 4, Werte)

        End If

        For i = 1 To 318
            Werte(i) = ""
        Next i

        If Check_M_1.CheckState = CheckState.Checked And Check_M_1.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_M_1.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_M1.Text).Select(St)
            DT_M1 = CurrentDB.Tables(tab_M1.Text)

            For i = 2 To DT_M1.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_M1.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"
            If D3.Text = "D3" Then D3.Text = "0"
            ' Nut 1 sits beyond P2 along the axis angle by D3 + D4. For example, D3 = 2 and D4 =
            ' 1.6 place it 3.6 units from P2.
            Objekt = Common.AcDoc.Utility.PolarPoint(P2, Win, CDbl(D3.Text) + CDbl(D4.Text))
            Mutter_zeich(Werte, Objekt, Win, 5)

        End If
        For i = 1 To 318
            Werte(i) = ""
        Next i

        If Check_M_2.CheckState = CheckState.Checked And Check_M_2.Visible Then
            St = "[#003#48] Like '" & Replace(nenncombo_M_2.Text, "'", "''") & "'"
            Dr = CurrentDB.Tables(tab_M2.Text).Select(St)
            DT_M2 = CurrentDB.Tables(tab_M2.Text)

            For i = 2 To DT_M2.Columns.Count - 1
                If Dr(0).Item(i).ToString <> "" Then
                    Werte(CShort(Mid(DT_M2.Columns(i).ColumnName, 2, 3))) = Dr(0).Item(i)
                End If
            Next i

            If Werte(19) = "brueniert" Then Werte(19) = "brüniert"
            If D3.Text = "D3" Then D3.Text = "0"
            ' Nut 2 is pushed further out by D5. Both nuts reuse the same D3 placeholder handling
            ' before converting.
            Objekt = Common.AcDoc.Utility.PolarPoint(P2, Win, CDbl(D3.Text) + CDbl(D4.Text) + CDbl(D5.Text))
            Mutter_zeich(Werte, Objekt, Win, 6)

        End If
        For i = 1 To 318
            Werte(i) = ""
        Next i
        '-------------------
        AnzahlObjekt = -1
        If Not SchraubeBlock Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = SchraubeBlock
        End If
        If Not Scheibe1Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Scheibe1Block
        End If
        If Not Scheibe2Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Scheibe2Block
        End If
        If Not Scheibe3Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Scheibe3Block
        End If
        If Not Scheibe4Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Scheibe4Block
        End If
        If Not Mutter1Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Mutter1Block
        End If
        If Not Mutter2Block Is Nothing Then
            AnzahlObjekt = AnzahlObjekt + 1
            Array_teil_Groups(AnzahlObjekt) = Mutter2Block
        End If

        ' Looks for an existing group with the base name "SC_" & Nummer. An empty one is deleted,
        ' but Found is still set, so the new group always gets a suffixed name in that case.
        For Each Objekt In Common.AcDoc.Groups
            If Objekt.name = ("SC_" & Nummer) Then
                If Common.AcDoc.Groups.Item("SC_" & Nummer).Count = 0 Then
                    Common.AcDoc.Groups.Item("SC_" & Nummer).Delete()
                End If
                Found = True
            End If
        Next Objekt

        If Found Then
            ' Fix(Timer) is whole seconds since midnight. For example, Nummer 5 at Timer 45296.7
            ' gives "SC_5_45296".
            Kombination = Common.AcDoc.Groups.Add("SC_" & Nummer & "_" & Fix(DateAndTime.Timer))
        Else
            Kombination = Common.AcDoc.Groups.Add("SC_" & Nummer)
        End If
        ' When AnzahlObjekt is -1, this yields a zero-length array.
        ReDim teil_Groups(AnzahlObjekt)


        ' Copies only the filled slots, so no Nothing entries reach AppendItems.
        If AnzahlObjekt >= 0 Then
            For i = 0 To AnzahlObjekt
                'Group Append
                teil_Groups(i) = Array_teil_Groups(i)
            Next i
        End If

        Kombination.AppendItems(teil_Groups)

        TestN()
        ' The trailing carriage return submits the command as if it were typed at the command
        ' line.
        Common.AcDoc.SendCommand("_redrawall" & vbCr)

' There is no Exit Sub before this label, so the normal path also runs it. Err.Number is then 0,
' and no message appears.
ErrorHandler:
        If (Err.Number) Then
            ' A system-modal box shows the error number and description; Err.Clear then resets the
            ' error state.
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly + MsgBoxStyle.SystemModal, txScrewdesigner & " - Schnittstelle")
            Err.Clear()
        End If
    End Sub

#End Region


End Class
