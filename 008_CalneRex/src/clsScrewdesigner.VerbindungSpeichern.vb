' Picks a screw length for a joint from a DataSet table, and keeps a list of named joint settings
' that are saved to and deleted from an XML file. sclengh_HM reads the clamp length, the D1–D4
' thicknesses and the overhang from the form, then walks the screw table's lengths in ascending
' order. Verbindung_Speichern and verbindung_loeschen change CurrentDB1 and write it to
' dbName_gesp, then call GespeicherteSuchen to refill the drop-down. The compile constant GC
' chooses which of the two CAD namespaces is imported.
#If GC = 1 Then
Imports Grx18.Runtime
Imports Grx18.ApplicationServices
Imports Grx18.EditorInput
Imports Grx18.DatabaseServices
Imports Grx18.Colors
#Else
Imports GrxCAD.Runtime
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Colors
#End If
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.ControlChars
Imports TELVOVAN_Lib
Imports TELVOVAN_Lib.AppData
Imports TELVOVAN_Lib.Global3d
Partial Public Class clsScrewdesigner
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Set to True by sclengh_HM when a matching row has a positive #015#48 value; the code shown
  ''' never resets it to False, so it carries over between calls.
  ''' </summary>
  Public Schaft As Boolean
  ''' <summary>
  ''' Holds the screw tables; sclengh_HM picks a table by the name in Tab_SC.
  ''' </summary>
  Public CurrentDB As DataSet
  ''' <summary>
  ''' Holds the saved joints in table 0; its contents are written as XML with schema to dbName_gesp.
  ''' </summary>
  Public CurrentDB1 As DataSet
  ''' <summary>
  ''' Replaced by sclengh_HM with the rows for the chosen nominal size, sorted by length.
  ''' </summary>
  Public Dr() As DataRow
  Public dbName_gesp As String
  Private txScrewdesigner As String

  Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
  Public WithEvents Ueberstand As System.Windows.Forms.TextBox
  Public WithEvents Warnung As System.Windows.Forms.Label
  Public WithEvents nenncombo As System.Windows.Forms.ComboBox
  Public WithEvents Klemmlänge As System.Windows.Forms.TextBox
  Public WithEvents Check1 As System.Windows.Forms.CheckBox
  Public WithEvents D6 As System.Windows.Forms.Label
  Public WithEvents D5 As System.Windows.Forms.Label
  Public WithEvents D4 As System.Windows.Forms.Label
  Public WithEvents D1 As System.Windows.Forms.Label
  Public WithEvents Tab_SC As System.Windows.Forms.Label
  Public WithEvents D2 As System.Windows.Forms.Label
  Public WithEvents D3 As System.Windows.Forms.Label

  ''' <summary>
  ''' Returns the longest table length that is at least summe3 (plus versatz) and not over summe1,
  ''' or 0 when nothing fits. Example: clamp 20, D1–D4 = 2,0,8,0, overhang 5, position 5 gives
  ''' summe3 30 and summe1 35. Lengths 25,30,35,40 give 25 skipped, 30 then 35 kept, and 40 returns
  ''' 35.
  ''' </summary>
  Function sclengh_HM(ByRef position As Short) As Double
    Dim ss As String
    Dim sz As Double
    Dim einhalten As Boolean
    Dim laengeOk As Boolean
    Dim a As Object
    Dim len, klemme, versatz As Object
    Dim d() As Double
    Dim summe1, summe2, summe3 As Object
    Dim anz1 As Double
    Dim ii, jj As Int32
    Dim m As Object = Nothing
    sz = 0
    klemme = Nothing
    d = New Double(6) {}

    klemme = Convert.ToDouble(Klemmlänge.Text)

    ' Position 6 adds D5 to the overhang allowance.
    Select Case position
      Case 5
        m = Convert.ToDouble(Ueberstand.Text)
      Case 6
        m = Convert.ToDouble(Ueberstand.Text) + Convert.ToDouble(D5.Text)
    End Select
    d(1) = Convert.ToDouble(D1.Text)
    d(2) = Convert.ToDouble(D2.Text)
    d(3) = Convert.ToDouble(D3.Text)
    d(4) = Convert.ToDouble(D4.Text)
    d(5) = Convert.ToDouble(D5.Text)
    d(6) = Convert.ToDouble(D6.Text)

    summe3 = klemme + d(1) + d(2) + d(3) + d(4)
    summe1 = summe3 + m
    summe2 = d(1) + d(2) + d(3) + d(4) + klemme
    ' A Tab_SC still showing "Label2" means no table is chosen, so the result is 0.
    ss = Tab_SC.Text : If ss = "Label2" Then sclengh_HM = 0 : Exit Function

    a = "[#003#48] like '" & nenncombo.Text.Replace("'", "''") & "'"
    ' The sort on #014#48 gives ascending lengths, so the first length over summe1 ends the search
    ' with the last one that fit.
    Dr = CurrentDB.Tables(ss).Select(a, "[#014#48]")
    versatz = 0
    ' Tables with '8' as the 4th character of their name need one extra unit of length.
    If Mid(ss, 4, 1) = 8 Then versatz = 1
    einhalten = False

    ' A negative allowance skips the search, and the function returns 0.
    If m >= 0 Then
      For ii = 0 To Dr.Count - 1 ' Länge durchlaufen
        len = Dr(ii).Item("#014#48") - versatz
        If summe3 <= len Then
          anz1 = Dr(ii)("#014#48")
          With CurrentDB.Tables(ss)
            For jj = 0 To .Columns.Count - 1
              If .Columns(jj).ColumnName = "#015#48" Then
                If Dr(ii)("#015#48") > 0 Then Schaft = True
              End If
            Next
          End With
          ' The shaft check runs only when the size text after its first character is a plain
          ' number, because that text is put straight into the filter.
          If Schaft = True AndAlso System.Text.RegularExpressions.Regex.IsMatch(Mid(nenncombo.Text, 2), "^\d+(\.\d+)?$") Then
            a = "[#013#48] = " & Mid(nenncombo.Text, 2)
            a = a & " AND " & "[#014#48] = " & anz1
            Dim treffer() As DataRow = CurrentDB.Tables(ss).Select(a)
            If treffer.Count > 0 Then
              ' Auswahl der Schraube nach Durchmesser
              If treffer(0).Item("#014#48") - treffer(0)("#015#48") > summe2 Then
                MsgBox("Der Schaft der gewählten Schraube" & vbLf &
                       "ist zu lang" & vbLf &
                       "Durchmesser ändern", vbSystemModal + vbCritical, txScrewdesigner)
                Return 0
              End If
            End If
          End If
          laengeOk = True
          ' With no earlier fit, the warning label is shown and the function returns 0.
          If anz1 > summe1 Then
            If sz > 0 Then
              sclengh_HM = sz : Exit Function
            End If
            laengeOk = False
            Warnung.Visible = True
            Exit Function
          End If
          If anz1 < summe3 Then
            MsgBox("Für diese Verbindung existiert keine gültige Schraubenlänge dieses Schraubentyps", vbSystemModal + vbCritical, txScrewdesigner)
            laengeOk = False
          End If
          If laengeOk = True Then
            sz = anz1
          End If
        End If
      Next
      sclengh_HM = sz
    End If
  End Function

  ''' <summary>
  ''' Lists only saved joints whose Check1 is True; errors are shown in a message box and then
  ''' cleared.
  ''' </summary>
  Sub GespeicherteSuchen()
    On Error GoTo fehler
    Dim ii As Int16
    Dim Dr1() As DataRow = CurrentDB1.Tables(0).Select("Check1=True")
    ToolStripComboBox1.Items.Clear()
    ToolStripComboBox1.Text = "Gespeicherte Verbindungen"
    For ii = 0 To Dr1.Count - 1
      ToolStripComboBox1.Items.Add(Dr1(ii)("Verbindungsname"))
    Next
    Exit Sub
fehler:
    MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - GespeicherteSuchen")
    Err.Clear()
  End Sub

  Sub verbindung_loeschen()
    ' Any exception ends the sub after a message.
    Try
      Dim ss As String = ToolStripComboBox1.Text
      If MsgBox("Wollen Sie wirklich " & ss & " unwiderruflich löschen?", vbYesNo, txScrewdesigner) = vbYes Then
        ' Quotes are doubled so that the name stays inside the filter literal; only the first
        ' match is deleted.
        Dim Dr() As DataRow = CurrentDB1.Tables(0).Select("Verbindungsname like '" & ss.Replace("'", "''") & "'")
        If Dr.Count > 0 Then
          Dr(0).Delete()
          CurrentDB1.WriteXml(dbName_gesp, System.Data.XmlWriteMode.WriteSchema) ' Datei speichern
          GespeicherteSuchen()
        End If
      End If
    Catch ex As System.Exception
      MsgBox(ex.Message, vbSystemModal + vbCritical, txScrewdesigner & " - verbindung_loeschen")
      Exit Sub
    End Try
  End Sub

  Sub Verbindung_Speichern()
    On Error GoTo fehler
    ' An empty name, which is also what a cancelled InputBox gives, stops the save.
    Dim ss As String = InputBox("Verbindungsname (Eindeutig)")
    If ss = "" Then Exit Sub
    Dim ii As Int16
    For ii = 0 To ToolStripComboBox1.Items.Count - 1
      If ss = ToolStripComboBox1.Items(ii) Then
        MsgBox("Dieser Name ist ungültig", vbSystemModal + vbCritical, txScrewdesigner) : Exit Sub
      End If
    Next
    Dim cntl1 As Control.ControlCollection = SplitContainer1.Panel2.Controls
    Dim row1 As DataRow = CurrentDB1.Tables(0).NewRow
    row1("Verbindungsname") = ss
    ' Each column is filled from the Panel2 control of the same name. The first substring rule
    ' that matches decides the branch, so the order of the ElseIf tests matters.
    For Each kk As DataColumn In CurrentDB1.Tables(0).Columns
      ss = kk.ColumnName
      If Not ss = "RegNr" And Not ss = "Verbindungsname" Then
        If ss.IndexOf("Check") > -1 Then
          If TypeOf (cntl1(ss)) Is CheckBox Then
            Dim ch As CheckBox = cntl1(ss)
            row1(ss) = ch.Checked
          End If
        ElseIf ss.IndexOf("ext") > -1 Or ss.IndexOf("ab") > -1 Then
          Dim gg As String = ""
          If Not IsNothing(cntl1(ss)) Then
            gg = cntl1(ss).Text
          End If
          ' Empty values, or captions beginning with "tab_", are not stored.
          If Not gg = "" And Mid(gg, 1, 4) <> ("tab_") Then
            row1(ss) = gg
          End If
        ElseIf ss.IndexOf("ater") > -1 Or ss.IndexOf("ober") > -1 Or ss.IndexOf("enn") > -1 Then
          Dim gg As String = ""
          If Not IsNothing(cntl1(ss)) Then
            gg = cntl1(ss).Text
          End If
          ' Placeholder captions are skipped, so unchosen combos leave the column empty.
          If Not gg = "" And gg <> "Material" And gg <> "Oberfläche" And gg <> "Nennmass" Then
            row1(ss) = gg
          End If
        ElseIf ss.Length = 2 And Mid(ss, 1, 1) = "D" Then
          If Not IsNothing(cntl1(ss)) Then
            row1(ss) = cntl1(ss).Text
          Else
            row1(ss) = ""
          End If
        End If
      End If
    Next
    row1("Ueberstand") = Ueberstand.Text
    CurrentDB1.Tables(0).Rows.Add(row1)
    CurrentDB1.WriteXml(dbName_gesp, System.Data.XmlWriteMode.WriteSchema) ' Datei speichern
    GespeicherteSuchen()
    Exit Sub
fehler:
    MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - Verbindung_Speichern")
    Err.Clear()
  End Sub

End Class
