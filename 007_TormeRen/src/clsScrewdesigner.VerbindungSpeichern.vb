' Finds a screw length from table data for the dimensions entered on the control, and keeps named
' connections in a second dataset that is written back to an XML file. sclengh_HM reads the clamp
' length and the section fields D1 to D6, narrows the table named by Tab_SC to the chosen nominal
' size, and walks its lengths in ascending order. Verbindung_Speichern copies panel controls into
' a new row by matching column names, and verbindung_loeschen removes a row by name. Both write
' the file with its schema and then call GespeicherteSuchen, which rebuilds ToolStripComboBox1
' from the rows whose Check1 is True.
Partial Public Class clsScrewdesigner
    Inherits UserControl

    Public WithEvents Check1 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Returns the chosen length, or 0 when the table is "Label2", when the shank check fails, or
    ''' when no listed length fits. Every Exit Function without an assignment returns the Double
    ''' default of 0.
    ''' </summary>
    Public Function sclengh_HM(ByRef position As Short) As Double
        Dim laenge As Object
        Dim laenge_g As Object
        Dim laenge_s As Double = 0
        Dim laenge_s_a As Object
        Dim laenge_min As Object
        Dim laenge_max As Double
        Dim abschnitt() As Double
        Dim tabe_nr As Object = Nothing
        Dim a, c, d As Object
        Dim hatSchaft As Boolean
        Dim gueltig As Boolean

        c = Nothing
        ReDim abschnitt(6)
        c = System.Convert.ToDouble(Klemmlänge.Text)
        ' Only positions 5 and 6 set tabe_nr, which is the margin added above d to form the upper
        ' limit laenge_min. Position 6 also adds D5 to that margin.
        Select Case position
            Case 5
                tabe_nr = System.Convert.ToDouble(Ueberstand.Text)
            Case 6
                tabe_nr = System.Convert.ToDouble(Ueberstand.Text) + System.Convert.ToDouble(D5.Text)
        End Select
        abschnitt(1) = System.Convert.ToDouble(D1.Text)
        abschnitt(2) = System.Convert.ToDouble(D2.Text)
        abschnitt(3) = System.Convert.ToDouble(D3.Text)
        abschnitt(4) = System.Convert.ToDouble(D4.Text)
        abschnitt(5) = System.Convert.ToDouble(D5.Text)
        abschnitt(6) = System.Convert.ToDouble(D6.Text)
        ' d is the shortest acceptable length: the clamp length plus sections D1 to D4. laenge_s_a
        ' repeats the same sum and is used only for the shank check.
        d = c + abschnitt(1) + abschnitt(2) + abschnitt(3) + abschnitt(4)
        laenge_min = d + tabe_nr
        laenge_s_a = abschnitt(1) + abschnitt(2) + abschnitt(3) + abschnitt(4) + c

        'Welche Tabelle soll durchsucht werden??
        Select Case Tab_SC.Text
            Case "Label2"
                sclengh_HM = 0
                Exit Function
            Case Else

                'Einschränken des DB-Views auf die ausgewählte Schraube
                a = "[#003#48] like '" + nenncombo.Text.Replace("'", "''") + "'"
                ' The rows are sorted ascending by length (#014#48). The loop below depends on
                ' this order, because it stops at the first length above laenge_min.
                Dr = CurrentDB.Tables(Tab_SC.Text).Select(a, "[#014#48]")

                'L250 ISO 4042 hat etwas kürzeres Kopfmass als ISO4017
                laenge_g = 0
                ' For tables whose name has 8 as its fourth character, each row length is reduced
                ' by 1 before it is compared with d. laenge_max still keeps the full value.
                If Mid(Tab_SC.Text, 4, 1) = 8 Then
                    laenge_g = 1
                End If
                hatSchaft = False

                'Durchsuchen der aktuellen Tabelle nach der besten passenden Länge nur für HM nötig SM länge ist über konstanten Überstand im schnellakkord definiert
                If tabe_nr >= 0 Then
                    For i = 0 To Dr.Count - 1
                        ' Rows whose reduced length is below d are skipped without changing any
                        ' state.
                        laenge = Dr(i)("#014#48") - laenge_g
                        If d <= laenge Then 'größte möglichkeit

                            laenge_max = Dr(i)("#014#48")

                            'Gewindelange
                            hatSchaft = False
                            With CurrentDB.Tables(Tab_SC.Text)
                                ' The shank column is looked up by name first, so tables without
                                ' #015#48 never index a missing column on the row.
                                For iffam As Integer = 0 To .Columns.Count - 1
                                    If .Columns(iffam).ColumnName = "#015#48" Then
                                        ' hatSchaft is reset for each row and only set True here.
                                        If Dr(i)("#015#48") > 0 Then hatSchaft = True
                                    End If
                                Next
                            End With

                            'Anpassen an den Schaft
                            If hatSchaft = True AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then
                                ' Uses the nominal text after its first character as a number. For
                                ' example, "A12" gives "[#013#48] = 12". The regex above ensures
                                ' this part is numeric before it goes into the filter.
                                a = "[#013#48] = " + Mid(nenncombo.Text, 2)
                                a = a & " AND " & "[#014#48] = " & laenge_max
                                Dim Dr1() As DataRow
                                Dr1 = CurrentDB.Tables(Tab_SC.Text).Select(a)
                                If Dr1.Count > 0 Then
                                    ' If length minus shank length (#015#48) exceeds the
                                    ' clamp-plus-sections sum, the message is shown and 0 is
                                    ' returned at once, even when a shorter candidate was already
                                    ' found.
                                    If Dr1(0)("#014#48") - Dr1(0)("#015#48") > laenge_s_a Then 'größte möglichkeit
                                        MsgBox("Der Schaft der gewählten Schraube" & vbLf & "ist zu lang" & vbLf & "Durchmesser ändern", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner)
                                        sclengh_HM = 0
                                        Exit Function
                                    End If
                                End If
                            End If

                            gueltig = True
                            ' Worked example: d=30, tabe_nr=5, so laenge_min=35, with lengths 25,
                            ' 30, 35 and 40. 25 is skipped. 30 and then 35 become laenge_s. 40
                            ' exceeds 35, so 35 is returned. If the first fitting length already
                            ' exceeds laenge_min, laenge_s is still 0, the Warnung label is shown,
                            ' and 0 is returned.
                            If laenge_max > laenge_min Then
                                If laenge_s > 0 Then
                                    sclengh_HM = laenge_s
                                    Exit Function
                                End If
                                gueltig = False
                                Warnung.Visible = True
                                Exit Function
                            End If
                            If laenge_max < d Then
                                MsgBox("Für diese Verbindung existiert keine gültige Schraubenlänge dieses Schraubentyps", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner)
                                gueltig = False
                            End If

                            ' Keeps the latest fitting length, which is the largest one so far
                            ' because of the sort order.
                            If gueltig Then laenge_s = laenge_max
                        End If
                    Next
                    ' Reached when no length exceeded laenge_min, so the longest fitting length,
                    ' or 0 if none fit, is returned.
                    sclengh_HM = laenge_s
                End If
        End Select

    End Function
    Public Sub GespeicherteSuchen()
        ' Errors jump to Err_ and are shown there. No exception leaves this method.
        On Error GoTo Err_
        Dim intZaehler As Short
        Dim ToolStripComboBox1x As DataRow()

        ' Only rows flagged Check1=True are listed, so rows with Check1 False stay in the file but
        ' are hidden from the list.
        ToolStripComboBox1x = CurrentDB1.Tables(0).Select("Check1=True")
        ToolStripComboBox1.Items.Clear()
        ' The text is set after Items.Clear, so the combo shows this caption until the user picks
        ' an entry.
        ToolStripComboBox1.Text = "Gespeicherte Verbindungen"

        For intZaehler = 0 To ToolStripComboBox1x.Count - 1
            ToolStripComboBox1.Items.Add(ToolStripComboBox1x(intZaehler)("Verbindungsname"))
        Next intZaehler

' Normal flow also falls into this label. Err().Number is then 0, so nothing is shown.
Err_:
        Select Case Err().Number
            Case 0
            Case Else
                MsgBox(Err().Number & Space(1) & Err().Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - GespeicherteSuchen")
                Err().Clear()
        End Select
    End Sub
    Public Sub verbindung_loeschen()
        Dim Dr As DataRow()
        Dim vbname As String

        Try
            vbname = ToolStripComboBox1.Text

            If MsgBox("Wollen Sie wirklich " & vbname & " unwiderruflich löschen?", MsgBoxStyle.YesNo, txScrewdesigner) = MsgBoxResult.Yes Then
                ' Single quotes are doubled so that names containing an apostrophe still form a
                ' valid filter. Only the first match is deleted.
                Dr = CurrentDB1.Tables(0).Select("Verbindungsname = '" & vbname.Replace("'", "''") & "'")
                If Dr.Count > 0 Then
                    'Den Löschkandidaten entfernen
                    Dr(0).Delete()
                    'Die DB zurückspeichern
                    CurrentDB1.WriteXml(dbName_gesp, XmlWriteMode.WriteSchema)
                    ' Rebuilds the list from the updated table, so the deleted name disappears
                    ' from the combo.
                    GespeicherteSuchen()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - verbindung_loeschen")
        End Try
    End Sub
    Public Sub Verbindung_Speichern()
        On Error GoTo Err_
        Dim verbindungsname As String
        Dim aktuelleverbindung As DataRow
        Dim column As DataColumn
        Dim ColumnName As String
        Dim textBox As CheckBox
        Dim feldwert As String
        Dim tag1 As String
        Dim intZaehler As Short
        Dim ctls As Control.ControlCollection

        verbindungsname = InputBox("Verbindungsname (Eindeutig)")
        ' InputBox returns an empty string on Cancel as well, so both cases leave without saving.
        If verbindungsname = "" Then Exit Sub

        'Nachsehen ob der Verbindungsname schon vorhanden ist
        For intZaehler = 0 To ToolStripComboBox1.Items.Count - 1
            ' The duplicate check covers only names currently in the combo, which
            ' GespeicherteSuchen fills from rows with Check1=True.
            If verbindungsname = ToolStripComboBox1.Items(intZaehler) Then
                MsgBox("Dieser Name ist ungültig", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner)
                Exit Sub
            End If
        Next intZaehler

        'Alles durchgehen und Daten in die 1 DS speichern
        ctls = SplitContainer1.Panel2.Controls
        ' Controls are matched by column name in Panel2 only. A column with no control of that
        ' name keeps its default value, except for two-character D columns.
        aktuelleverbindung = CurrentDB1.Tables(0).NewRow()

        aktuelleverbindung("Verbindungsname") = verbindungsname 'neuer Datensatz 
        For Each column In CurrentDB1.Tables(0).Columns
            ColumnName = column.ColumnName
            Select Case ColumnName
                ' RegNr is not written. Verbindungsname was already set above, so it is not
                ' overwritten here.
                Case "RegNr", "Verbindungsname" 'soll bleiben oder eben nicht gespeichert werden
                Case Else
                    ' The branches are checked in order: "Check", then "ext"/"ab", then
                    ' "ater"/"ober"/"enn", then D plus one character. A name matching several
                    ' substrings takes the first branch.
                    If ColumnName.IndexOf("Check") > -1 Then 'Checkboxen auslesen
                        '... check1 bis check5
                        If TypeOf (ctls.Item(ColumnName)) Is CheckBox Then
                            textBox = ctls.Item(ColumnName)
                            aktuelleverbindung(ColumnName) = textBox.Checked
                        End If
                    Else
                        If ColumnName.IndexOf("ext") > -1 Or ColumnName.IndexOf("ab") > -1 Then 'Textboxen auslesen
                            feldwert = ""
                            If Not IsNothing(ctls.Item(ColumnName)) Then feldwert = ctls.Item(ColumnName).Text
                            ' Empty text and values starting with "tab_" are not stored, so those
                            ' columns keep their defaults.
                            If feldwert <> "" And Mid(feldwert, 1, 4) <> "tab_" Then aktuelleverbindung(ColumnName) = feldwert 'Field exists in DS?
                        Else
                            If ColumnName.IndexOf("ater") > -1 Or ColumnName.IndexOf("ober") > -1 Or ColumnName.IndexOf("enn") > -1 Then 'Dropdownlisten (Comboboxen) auslesen
                                tag1 = ""
                                If Not IsNothing(ctls.Item(ColumnName)) Then tag1 = ctls.Item(ColumnName).Text
                                ' The combo captions "Material", "Oberfläche" and "Nennmass" are
                                ' treated as no selection and are not stored.
                                If tag1 <> "" And tag1 <> "Material" And tag1 <> "Oberfläche" And tag1 <> "Nennmass" Then aktuelleverbindung(ColumnName) = tag1 'Field exists in DS?
                            Else
                                ' Two-character names such as D1 to D6 hold diameter texts. A
                                ' missing control stores "" instead of leaving the default.
                                If ColumnName.Length = 2 And Mid(ColumnName, 1, 1) = "D" Then 'Durchmesser auslesen
                                    If Not IsNothing(ctls.Item(ColumnName)) Then
                                        aktuelleverbindung(ColumnName) = ctls.Item(ColumnName).Text
                                    Else
                                        aktuelleverbindung(ColumnName) = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
        Next
        ' Ueberstand matches none of the substring branches above, so it is assigned explicitly.
        aktuelleverbindung("Ueberstand") = Ueberstand.Text

        'Neue Verbindung zum Bestand hinzufügen
        CurrentDB1.Tables(0).Rows.Add(aktuelleverbindung)

        'Die DB zurückspeichern
        CurrentDB1.WriteXml(dbName_gesp, XmlWriteMode.WriteSchema)

        'Die Liste neuladen
        GespeicherteSuchen()

' Normal completion also passes through here with Err().Number 0, which shows nothing. Any error
' before this point skips the save and the list reload.
Err_:
        Select Case Err().Number
            Case 0
            Case Else
                MsgBox(Err().Number & Space(1) & Err().Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, txScrewdesigner & " - Verbindung_Speichern")
                Err().Clear()
        End Select

    End Sub

End Class
