' Manages a screw-connection designer: it works out a screw length from the entered clamp data and
' a screw table, and it lists, saves and deletes named connections in a second dataset that is
' written to an XML file. sclengh_HM reads the Klemmlänge, Ueberstand and D1–D6 fields, filters
' the table named in Tab_SC by the nenncombo value, and walks the sorted lengths.
' Verbindung_Speichern copies Panel2 control values into a new row, and verbindung_loeschen
' removes a row. Both write the whole dataset to dbName_gesp and then call GespeicherteSuchen, so
' the combo box always shows the saved state.
Option Explicit On

Imports System
Imports DatabaseServices = ZwSoft.ZwCAD.DatabaseServices
Imports ApplicationServices = ZwSoft.ZwCAD.ApplicationServices
Imports EditorInput = ZwSoft.ZwCAD.EditorInput
Imports Runtime = ZwSoft.ZwCAD.Runtime
Imports Colors = ZwSoft.ZwCAD.Colors
Imports Geometry = ZwSoft.ZwCAD.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports CalneRex.Files.DialogForms.ScrewDesigner
Imports CalneRex.AutoFiles

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region 'Declarations

#Region "Methods"

    ''' <summary>
    ''' Returns the largest table length L that lies between sclmin (+adj) and sclmax. It returns 0
    ''' when there is no table, when the shaft is too long, or when even the first fitting length
    ''' exceeds sclmax. For example, with sclmin 40, schaftL 10 and lengths 35, 40, 45, 50, 55, the
    ''' values 40, 45 and 50 are each stored in turn, and 55 returns 50.
    ''' </summary>
    Public Function sclengh_HM(ByRef position As Int16) As Double
        Dim SCL_Hm As Double = 0.0 '[#017#48]  ;172-50-8 Berechnung
        Dim lwa() As Double  '[#001#08]  ;
        Dim lab_which As Double
        Dim sclmin As Object, sclmax As Object
        Dim klemmlmin As Object '[#008#48]    ;[#001#00]   ;172-50-8
        Dim klemmlmax As Object '      ;172-51-4 Maximale Klemmlänge in der Konstruktion
        Dim schaftL As Object = Nothing   '[#015#48]-'[#016#48] ist Schaftlänge größer als vorhandene Klemmlänge
        Dim Ll As String   '[#003#48]  Berechnungsgrundlage
        Dim sqlstr As Object
        Dim adj As Object
        Dim schaftsuch As Boolean
        Dim slsuch As Boolean

        klemmlmin = Nothing
        ReDim lwa(6)
        klemmlmin = CDbl(Klemmlänge.Text)
        ' position selects the allowance: 5 uses Ueberstand alone, and 6 adds D5. Any other value
        ' leaves schaftL as Nothing.
        Select Case position
            Case 5
                schaftL = CDbl(Ueberstand.Text) '(2)
            Case 6
                schaftL = CDbl(Ueberstand.Text) + CDbl(D5.Text)   '<<<<<<<< M20
        End Select
        ' lwa(0) and lwa(5) and lwa(6) are not used in the sums below. Each text is converted
        ' implicitly to Double, so a non-numeric entry raises an error here.
        lwa(1) = D1.Text
        lwa(2) = D2.Text
        lwa(3) = D3.Text
        lwa(4) = D4.Text
        lwa(5) = D5.Text
        lwa(6) = D6.Text

        ' Minimum length is clamp length plus the four layers D1–D4. klemmlmax below is the same
        ' sum, used as the clamp length for the shaft check.
        sclmin = klemmlmin + lwa(1) + lwa(2) + lwa(3) + lwa(4)
        sclmax = sclmin + schaftL
        klemmlmax = lwa(1) + lwa(2) + lwa(3) + lwa(4) + klemmlmin

        Ll = Tab_SC.Text
        ' A Tab_SC text of "Label2" means no screw table has been chosen, so the function returns
        ' 0 before touching CurrentDB.
        If Ll = "Label2" Then
            sclengh_HM = 0
            Exit Function
        End If
        ' Single quotes are doubled so the combo text cannot end the filter string. Rows are
        ' sorted ascending by length, and the loop depends on that order.
        sqlstr = "[#003#48] like '" & Replace(nenncombo.Text, "'", "''") & "'"
        Dr = CurrentDB.Tables(Ll).Select(sqlstr, "[#014#48]")
        ' The fourth character of the table name decides adj. For "8", a length must exceed sclmin
        ' by one more unit before it counts.
        Select Case Mid(Ll, 4, 1)
            Case 8
                adj = 1
            Case Else
                adj = 0
        End Select
        Dim wa As Object
        schaftsuch = False
        ' With a negative schaftL nothing is searched and the function returns its default of 0.
        If schaftL >= 0 Then
            For i As Integer = 0 To Dr.Count - 1
                wa = Dr(i).Item("#014#48") - adj
                If sclmin <= wa Then
                    lab_which = Dr(i).Item("#014#48")
                    Schaft = False
                    ' Schaft is set only when the table actually has a #015#48 column and this
                    ' row's value is positive. Tables without the column skip the shaft check.
                    For j As Integer = 0 To CurrentDB.Tables(Ll).Columns.Count - 1
                        Select Case CurrentDB.Tables(Ll).Columns(j).ColumnName
                            Case "#015#48"
                                If Dr(i).Item("#015#48") > 0 Then Schaft = True       '<<<<<<<<<<<< für M24
                        End Select
                    Next
                    ' The shaft check runs only when the combo text after its first character is a
                    ' plain number. That number is inserted unquoted into the second filter.
                    If Schaft AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then ' Suche L nach Nennmass und Anzahl Lagen bei M24
                        sqlstr = "[#013#48] = " & Mid(nenncombo.Text, 2)
                        sqlstr = sqlstr & " AND " & "[#014#48] = " & lab_which
                        Dim dr1() As DataRow = CurrentDB.Tables(Ll).Select(sqlstr)
                        If dr1.Count > 0 Then
                            ' Only the first matching row is checked. If length minus shaft
                            ' exceeds the clamp length, the user is told to change the diameter
                            ' and 0 is returned.
                            If dr1(0).Item("#014#48") - dr1(0).Item("#015#48") > klemmlmax Then
                                MsgBox("Der Schaft der gewählten Schraube" & vbLf & "ist zu lang" & vbLf & "Durchmesser ändern", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
                                sclengh_HM = 0
                                Exit Function

                            End If
                        End If
                    End If
                    slsuch = True
                    ' The first length past sclmax ends the search. The previously stored fitting
                    ' length is returned, or Warnung is shown and 0 returned if none was stored.
                    If lab_which > sclmax Then
                        If SCL_Hm > 0 Then
                            sclengh_HM = SCL_Hm
                            Exit Function
                        Else
                            slsuch = False
                            Warnung.Visible = True
                            Exit Function
                        End If
                    End If
                    If lab_which < sclmin Then
                        MsgBox("Für diese Verbindung existiert keine gültige Schraubenlänge dieses Schraubentyps", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
                        slsuch = False
                    End If
                    ' Each fitting length overwrites the previous one, so after the loop SCL_Hm
                    ' holds the largest length not above sclmax.
                    If slsuch Then SCL_Hm = lab_which
                End If

            Next
            sclengh_HM = SCL_Hm
        Else
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the combo box from rows whose Check1 is True. The text is reset to a prompt because
    ''' Items.Clear does not clear it.
    ''' </summary>
    Public Sub GespeicherteSuchen()
        On Error GoTo GS_FEHLER
        Dim id As Int16
        Dim Dra() As DataRow
        Dra = CurrentDB1.Tables(0).Select("Check1=True")
        ToolStripComboBox1.Items.Clear()
        ToolStripComboBox1.Text = "Gespeicherte Verbindungen"
        For id = 0 To Dra.Count - 1
            ToolStripComboBox1.Items.Add(Dra(id).Item("Verbindungsname"))
        Next
        Exit Sub
GS_FEHLER:
        MsgBox(CStr(Err.Number) & Strings.Space(1) & Err.Description, _
        MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, _
        txScrewdesigner & " - GespeicherteSuchen")
        Err.Clear()


    End Sub

    ''' <summary>
    ''' Deletes only the first row whose name matches the combo text, and only after a Yes answer.
    ''' It then rewrites the XML file with its schema and refreshes the list.
    ''' </summary>
    Public Sub verbindung_loeschen()
        Dim drGefunden() As DataRow
        Try
            Dim gName As String = ToolStripComboBox1.Text
            If MsgBox("Wollen Sie wirklich " & gName & " unwiderruflich löschen?", MsgBoxStyle.YesNo, txScrewdesigner) = MsgBoxResult.Yes Then
                drGefunden = CurrentDB1.Tables(0).Select("Verbindungsname = '" & Replace(gName, "'", "''") & "'")
                If drGefunden.Count > 0 Then
                    drGefunden(0).Delete()
                    CurrentDB1.WriteXml(dbName_gesp, XmlWriteMode.WriteSchema)
                    GespeicherteSuchen()
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - verbindung_loeschen")
        End Try
    End Sub

    ''' <summary>
    ''' An empty name, which is also what a cancelled InputBox returns, aborts. Uniqueness is
    ''' checked only against the names currently in the combo box, that is rows with Check1 True.
    ''' </summary>
    Public Sub Verbindung_Speichern()
        On Error GoTo VS_FEHLER
        Dim id As Int16
        Dim nthwc As Windows.Forms.Control.ControlCollection
        Dim neueZeile As DataRow
        Dim VBName As String = InputBox("Verbindungsname (Eindeutig)")
        If VBName = "" Then Exit Sub
        For id = 0 To ToolStripComboBox1.Items.Count - 1
            If VBName = ToolStripComboBox1.Items.Item(id) Then
                MsgBox("Dieser Name ist ungültig", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
                Exit Sub
            End If
        Next
        nthwc = SplitContainer1.Panel2.Controls
        neueZeile = CurrentDB1.Tables(0).NewRow()
        neueZeile.Item("Verbindungsname") = VBName
        ' Each column is filled from the Panel2 control of the same name. The substring tests run
        ' in this order, so a column containing "Check" never reaches the text branches.
        For Each clm As DataColumn In CurrentDB1.Tables(0).Columns
            Select Case clm.ColumnName
                Case "RegNr", "Verbindungsname"
                Case Else
                    If clm.ColumnName.IndexOf("Check") > -1 Then
                        If TypeOf nthwc.Item(clm.ColumnName) Is CheckBox Then
                            Dim nthchk As CheckBox
                            nthchk = CType(nthwc.Item(clm.ColumnName), CheckBox)
                            neueZeile(clm.ColumnName) = nthchk.Checked
                        End If
                    ElseIf clm.ColumnName.IndexOf("ext") > -1 Or clm.ColumnName.IndexOf("ab") > -1 Then
                        Dim nthtxt As String = ""
                        If Not IsNothing(nthwc.Item(clm.ColumnName)) Then nthtxt = nthwc.Item(clm.ColumnName).Text
                        ' Empty texts and texts beginning with "tab_" are left unset in the row.
                        If (nthtxt <> "") And (Mid(nthtxt, 1, 4) <> "tab_") Then
                            neueZeile(clm.ColumnName) = nthtxt
                        End If
                    ElseIf clm.ColumnName.IndexOf("ater") > -1 Or clm.ColumnName.IndexOf("ober") > -1 Or clm.ColumnName.IndexOf("enn") > -1 Then
                        Dim nthtxt As String = ""
                        If Not IsNothing(nthwc.Item(clm.ColumnName)) Then nthtxt = nthwc.Item(clm.ColumnName).Text
                        ' The placeholder texts Material, Oberfläche and Nennmass count as no
                        ' selection and are not stored.
                        If (nthtxt <> "") And (nthtxt <> "Material") And (nthtxt <> "Oberfläche") And (nthtxt <> "Nennmass") Then
                            neueZeile(clm.ColumnName) = nthtxt
                        End If
                    ElseIf clm.ColumnName.Length = 2 And Mid(clm.ColumnName, 1, 1) = "D" Then
                        If Not IsNothing(nthwc.Item(clm.ColumnName)) Then
                            neueZeile(clm.ColumnName) = nthwc.Item(clm.ColumnName).Text

                        Else
                            neueZeile(clm.ColumnName) = ""
                        End If
                    End If
            End Select
        Next
        ' Ueberstand is set explicitly after the loop, whatever the column-name rules above did
        ' for it.
        neueZeile("Ueberstand") = Ueberstand.Text
        CurrentDB1.Tables(0).Rows.Add(neueZeile)
        CurrentDB1.WriteXml(dbName_gesp, XmlWriteMode.WriteSchema)
        GespeicherteSuchen()
        Exit Sub
VS_FEHLER:
        MsgBox(CStr(Err.Number) & Strings.Space(1) & Err.Description, _
        MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, _
        txScrewdesigner & " - Verbindung_Speichern")
        Err.Clear()
    End Sub

#End Region

End Class
