' Rebuilds a screw assembly in the open Bricscad drawing from the settings of this form. It first
' deletes the blocks of the previous build. Then, for the screw, up to four washers and up to two
' nuts whose check boxes are checked and visible, it looks up one row in a table of CurrentDB,
' spreads that row's cells into the array G by column number, and passes G to the matching drawing
' routine. The block fields are set to Nothing before drawing and read back afterwards, so the new
' group SC_ plus Nummer only collects blocks assigned during this run. Any runtime error skips the
' remaining steps and ends in a message box.
Imports BricscadApp
Imports BricscadDb
Imports BricscadGi
Imports System.Runtime.InteropServices
Imports Bricscad.EditorInput
Imports bd = Bricscad.ApplicationServices
Imports Common
Imports Common.AcDoc.Utility


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl


    Public Sub Schnittstelle()
        On Error GoTo fehler
        Dim a As Short
        Dim c As Object
        Dim DaSc As System.Data.DataTable
        Dim DaSc_So1, DaSc_So2, DaSc_Su1, DaSc_Su2 As System.Data.DataTable
        Dim DaSc_M1, DaSc_M2 As System.Data.DataTable
        Dim G(320) As Object
        Dim Anzahl As Short
        Dim länge As Double
        Dim Group_Exists As Boolean
        Dim aNewObjects(6) As AcadEntity
        ' A negative overhang clears the lower washers and both nuts, so only the screw and the
        ' upper washers can be drawn. Ueberstand.Text is converted to a number for this
        ' comparison.
        If Ueberstand.Text < 0 Then
            Check_S_u1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check_S_u2.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check_M_1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check_M_2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' This length is used twice: it gates drawing the screw, and it is matched exactly against
        ' column [#014#48] of the screw table.
        länge = SClengh()
        ' Setting each field to Nothing after Delete matters because the collection step near the
        ' end tests these same fields. Without it, stale blocks would be added to the group.
        If SchraubeBlock IsNot Nothing Then SchraubeBlock.Delete() : SchraubeBlock = Nothing
        If Scheibe1Block IsNot Nothing Then Scheibe1Block.Delete() : Scheibe1Block = Nothing
        If Scheibe2Block IsNot Nothing Then Scheibe2Block.Delete() : Scheibe2Block = Nothing
        If Scheibe3Block IsNot Nothing Then Scheibe3Block.Delete() : Scheibe3Block = Nothing
        If Scheibe4Block IsNot Nothing Then Scheibe4Block.Delete() : Scheibe4Block = Nothing
        If Mutter1Block IsNot Nothing Then Mutter1Block.Delete() : Mutter1Block = Nothing
        If Mutter2Block IsNot Nothing Then Mutter2Block.Delete() : Mutter2Block = Nothing
            '###########Einfügen in Schnittstelle########################################
''''Schraube
        With Me
            ' True for both Checked and Indeterminate, because only Unchecked gives False.
            Dim bx_pl As Boolean = Not .Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Dim bo As Double = .Ueberstand.Text
            Dim bc As Double = Winkel()
            Dim bz As String = .Text_Kopf.Text
            ' Turns the head description into a short key. Descriptions not listed here keep their
            ' text unchanged.
            Select Case bz
                Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe"
                    bz = "DIN FaBo"
                Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe"
                    bz = "DIN FaBo"
                Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                    bz = "DIN FaSp"
                Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                    bz = "DIN FaSpDi"
                Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                    bz = "DIN FaSt"
                Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                    bz = "DIN FaStDi"
                Case "Becherschrauben"
                    bz = "DIN Becher"
                Case "Linsenschrauben mit Innensechskant ISO 7380"
                    bz = "DIN 7380"
            End Select
            ' Mid then drops everything before the first DIN. If DIN does not occur, InStr gives
            ' 0, Mid raises an error, and control jumps to fehler.
            Dim pos_din As Short = InStr(1, bz, "DIN")
            bz = Mid(bz, pos_din)
            If .Check_kopf.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' The screw is drawn only when the head box is checked and the computed length
                ' exceeds 1.
                If länge > 1 Then
                    Dim category_4 As String
                    ' Single quotes in the nominal size are doubled so that DataTable.Select still
                    ' parses the filter expression.
                    category_4 = "[#003#48] Like '" & Replace(.nenncombo.Text, "'", "''")
                    category_4 = category_4 & "' AND [#014#48] = " & länge
                    ' Only the first matching row is used. When nothing matches, Dr(0) raises an
                    ' error, so none of the later parts are drawn and no group is made.
                    Dr = .CurrentDB.Tables(.Tab_SC.Text).Select(category_4)
                    DaSc = .CurrentDB.Tables(.Tab_SC.Text)
                    'Zeichen schraube
                    For a = 2 To (DaSc.Columns.Count - 1)
                        ' Columns from index 2 on carry their target slot in characters 2 to 4 of
                        ' the name. For example, a column named #019#48 yields 019, which is 19,
                        ' and fills G(19). Empty cells leave the slot unchanged.
                        If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                    Next
                    Call SCInsert(P1, P2, bc, bx_pl, bo, G)
                End If
            End If
            ' Clears G before the next part so that values from the screw row cannot leak into the
            ' washer. Only slots 1 to 318 are cleared, so slots 0, 319 and 320 keep whatever was
            ' written there.
            For a = 1 To 318
                G(a) = ""
            Next
            If .Check_S_o1.CheckState = System.Windows.Forms.CheckState.Checked And .Check_S_o1.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_S_o1.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_So1.Text).Select(category_4)
                DaSc_So1 = .CurrentDB.Tables(.tab_So1.Text)
                For a = 2 To (DaSc_So1.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_So1.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                ' Normalises the finish text in slot 19 to the umlaut spelling before drawing.
                If G(19) = "brueniert" Then G(19) = "brüniert"
                ' An HV washer designation selects the separate HV drawing routine. Position
                ' number 1 tells the routine which washer slot this is.
                If .Text_S_o1.Text.IndexOf("HV") > -1 Then
                    Call ScheibeHV(P1, P2, bc, 1, G)
                Else
                    Call Scheibe(P1, P2, bc, 1, G)
                End If

            End If
            For a = 1 To 318
                G(a) = ""
            Next a

            'Unterlegscheibe unter Schraubenkonfiguration 
            If .Check_S_o2.CheckState = System.Windows.Forms.CheckState.Checked And .Check_S_o2.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_S_o2.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_So2.Text).Select(category_4)
                DaSc_So2 = .CurrentDB.Tables(.tab_So2.Text)

                For a = 2 To (DaSc_So2.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_So2.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                If G(19) = "brueniert" Then G(19) = "brüniert"
                c = PolarPoint(P1, (bc + Math.PI), .D1.Text)
                Call Scheibe(P1, P2, bc, 2, G)
            End If
            'Unterlegscheibe unter Schraubenkopf
            For a = 1 To 318
                G(a) = ""
            Next a

            'Unterlegscheiben unter mutter 2
            If .Check_S_u1.CheckState = System.Windows.Forms.CheckState.Checked And .Check_S_u1.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_S_u1.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_Su1.Text).Select(category_4)
                DaSc_Su1 = .CurrentDB.Tables(.tab_Su1.Text)
                For a = 2 To (DaSc_Su1.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_Su1.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                If G(19) = "brueniert" Then G(19) = "brüniert"
                If .Text_S_u1.Text.IndexOf("HV") > -1 Then
                    Call ScheibeHV(P1, P2, bc, 3, G)
                Else
                    Call Scheibe(P1, P2, bc, 3, G)
                End If
            End If
            For a = 1 To 318
                G(a) = ""
            Next

            'Unterlegscheibe unter Schraubenkonfiguration
            If .Check_S_u2.CheckState = System.Windows.Forms.CheckState.Checked And .Check_S_u2.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_S_u2.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_Su2.Text).Select(category_4)
                DaSc_Su2 = .CurrentDB.Tables(.tab_Su2.Text)

                For a = 2 To (DaSc_Su2.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_Su2.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                If G(19) = "brueniert" Then G(19) = "brüniert"
                ' When D3 still shows its own label instead of a value, it is replaced by 0 so
                ' that the later numeric conversions succeed.
                If .D3.Text = "D3" Then .D3.Text = "0"
                c = PolarPoint(P2, bc, .D3.Text)
                Call Scheibe(P1, P2, bc, 4, G)
            End If
        End With
        For a = 1 To 318
            G(a) = ""
        Next
        'Mutter1
        With Me
            If .Check_M_1.CheckState = System.Windows.Forms.CheckState.Checked And .Check_M_1.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_M_1.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_M1.Text).Select(category_4)
                DaSc_M1 = .CurrentDB.Tables(.tab_M1.Text)
                For a = 2 To (DaSc_M1.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_M1.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                If G(19) = "brueniert" Then G(19) = "brüniert"
                If .D3.Text = "D3" Then .D3.Text = "0"
                ' The first nut sits on the axis from P2 in direction bc, at distance D3 plus D4.
                ' For example, with D3 shown as its label (so 0) and D4 = 8, the nut is placed 8
                ' units from P2.
                c = PolarPoint(P2, bc, CDbl(.D3.Text) + CDbl(.D4.Text))
                Call Mutter_zeich(G, c, bc, 5)
            End If


            For a = 1 To 318
                G(a) = ""
            Next
            'muter2
            If .Check_M_2.CheckState = System.Windows.Forms.CheckState.Checked And .Check_M_2.Visible Then
                Dim category_4 As String
                category_4 = "[#003#48] Like '" & Replace(.nenncombo_M_2.Text, "'", "''") & "'"
                Dr = .CurrentDB.Tables(.tab_M2.Text).Select(category_4)
                DaSc_M2 = .CurrentDB.Tables(.tab_M2.Text)
                'Zeichen mutter
                For a = 2 To (DaSc_M2.Columns.Count - 1)
                    If Dr(0)(CShort(a)).ToString <> "" Then G(CShort(Mid(DaSc_M2.Columns(a).ColumnName, 2, 3))) = Dr(0)(CShort(a))
                Next
                If G(19) = "brueniert" Then G(19) = "brüniert"
                If .D3.Text = "D3" Then .D3.Text = "0"
                ' The second nut lies a further D5 along the same axis. With D3 = 0, D4 = 8 and D5
                ' = 8, it is 16 units from P2.
                c = PolarPoint(P2, bc, CDbl(.D3.Text) + CDbl(.D4.Text) + CDbl(.D5.Text))
                Call Mutter_zeich(G, c, bc, 6)
            End If
        End With
        For a = 1 To 318
            G(a) = ""
        Next
        ' Anzahl holds the last filled index, starting at -1 for an empty list. For example, if
        ' only the screw and the first nut were drawn, they land in slots 0 and 1 and Anzahl ends
        ' at 1.
        Anzahl = -1
        If SchraubeBlock IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = SchraubeBlock
        End If
        If Scheibe1Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Scheibe1Block
        End If
        If Scheibe2Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Scheibe2Block
        End If
        If Scheibe3Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Scheibe3Block
        End If
        If Scheibe4Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Scheibe4Block
        End If
        If Mutter1Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Mutter1Block
        End If
        If Mutter2Block IsNot Nothing Then
            Anzahl = Anzahl + 1
            aNewObjects(Anzahl) = Mutter2Block
        End If
        ' Looks for an existing group with the base name. An empty one is deleted, but
        ' Group_Exists is still set, so the new group receives a suffix either way.
        For Each grp As Object In AcDoc.Groups
            If grp.name = "SC_" & Nummer Then
                If AcDoc.Groups.Item("SC_" & Nummer).Count = 0 Then
                    AcDoc.Groups.Item("SC_" & Nummer).Delete()
                End If
                Group_Exists = True
            End If
        Next
        If Group_Exists Then
            ' Fix(Timer) appends the whole seconds since midnight. At 10:00:05.7 the name becomes
            ' SC_ plus Nummer plus _36005.
            Kombination = AcDoc.Groups.Add("SC_" & Nummer & "_" & Fix(Timer))
        Else
            Kombination = AcDoc.Groups.Add("SC_" & Nummer)
        End If
        ' Declaring the upper bound as Anzahl gives Anzahl + 1 slots. When no part was drawn,
        ' Anzahl is -1 and the array is empty.
        Dim aObjects(Anzahl) As AcadEntity
        If Anzahl >= 0 Then
            For a = 0 To Anzahl
                aObjects(a) = aNewObjects(a)
            Next
        End If
        Kombination.AppendItems(aObjects)
        TestN()
        ' The trailing carriage return submits the redraw command to the command line.
        AcDoc.SendCommand("_redrawall" & vbCr)
' Normal execution also falls through to this label. Err.Number is then 0, and nothing is shown.
fehler:
        Select Case Err.Number
            Case 0
            Case Else
                ' Shows the error number and description in a system-modal box titled with
                ' txScrewdesigner, then clears the error so it does not carry over to later On
                ' Error checks.
                MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Schnittstelle")
                Err.Clear()
        End Select
    End Sub

End Class
