' Handlers for the nenncombo_M_1 and nenncombo_M_2 combos, the oberfl_M_1/M_2 selections and a
' navigator refresh on the designer control. Each combo handler finds the row whose [#003#48]
' column matches the combo text, in the table named by the tab_M1 or tab_M2 label. It copies a
' value from that row into D5 or D6, may recompute the length, then calls TestN and re-enables the
' list and insert controls. State is shared with the rest of the partial class through fields such
' as CurrentDB, Runedit, AllLoaded2 and NewIn.
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports System.Data
Imports System.Math


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Public WithEvents Text_M_2 As System.Windows.Forms.Label
    Public WithEvents tab_M2 As System.Windows.Forms.Label
    Public WithEvents D6 As System.Windows.Forms.Label
    Public WithEvents Text_M_1 As System.Windows.Forms.Label
    Public WithEvents D5 As System.Windows.Forms.Label
    Public WithEvents tab_M1 As System.Windows.Forms.Label

    ''' <summary>
    ''' OLE colour value that the combo handlers convert with ColorTranslator.FromOle to reset a
    ''' combo's background.
    ''' </summary>
    Public Const Weiss As Integer = &H80000005

    ''' <summary>
    ''' There is no Exit Sub before the handler label, so normal runs fall into it with Err.Number 0
    ''' and show no message.
    ''' </summary>
    Sub NavigatorN()
        On Error GoTo ErrorHandler

        Hiralevel = 1
        ListViewFill()
        Dim searchexp As String = "aktiv = " & True
        ' Dr receives the rows of "hira" where aktiv is True before the second fill runs at level
        ' 2.
        Dr = CurrentDB.Tables("hira").Select(searchexp)
        Hiralevel = Hiralevel + 1
        ListViewFill()

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner + " - NavigatorN")
            Err.Clear()
        End If
        Exit Sub
    End Sub


    Sub nenncombo_M_1N()
        On Error GoTo ErrorHandler

        nenncombo_M_1.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
        Dim searchexp As String
        Dim searchtab As String
        Dim i As Double
        searchtab = tab_M1.Text
        searchexp = "[#003#48] " & "like '" & nenncombo_M_1.Text & "'"
        ' If nothing matches, DRows(0) raises an index error and the handler exits silently,
        ' skipping TestN and the re-enabling steps.
        Dim DRows() As DataRow = CurrentDB.Tables(searchtab).Select(searchexp)

        ' Uses column #015#48 when the table has it, otherwise falls back to #041#48.
        If DRows(0).Table.Columns.Contains("#015#48") = True Then
            D5.Text = DRows(0)("#015#48")
        Else
            D5.Text = DRows(0)("#041#48")
        End If
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
            ' AllLoaded2 is False only while Ueberstand.Text is set; if the read fails, it stays
            ' False.
            AllLoaded2 = False
            Ueberstand.Text = DRows(0)("#015#48")
            AllLoaded2 = True
        End If

        If Runedit = False Then
            ' The length is recalculated only outside edit mode; a result of 40 shows as "L=40".
            i = SClengh()
            Laenge.Text = "L=" & i
        End If

        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        NewIn = False

ErrorHandler:
        Exit Sub
    End Sub
    Sub nenncombo_M_2N()
        On Error GoTo ErrorHandler

        nenncombo_M_2.BackColor = System.Drawing.ColorTranslator.FromOle(Weiss)
        Dim searchexp As String
        Dim searchtab As String
        Dim i As Double
        searchtab = tab_M2.Text
        searchexp = "[#003#48] " & "like '" & nenncombo_M_2.Text & "'"
        Dim DRows() As DataRow = CurrentDB.Tables(searchtab).Select(searchexp)

        If DRows(0).Table.Columns.Contains("#015#48") Then
            D6.Text = DRows(0)("#015#48")
        Else
            D6.Text = DRows(0)("#041#48")
        End If
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
            AllLoaded2 = False
            Ueberstand.Text = DRows(0)("#015#48")
            AllLoaded2 = True
        End If

        If Runedit = False Then
            i = SClengh()
            Laenge.Text = "L=" & i
        End If

        TestN()
        ListView.Enabled = True
        Einf_Oben.Enabled = True
        Einf_Unten.Enabled = True
        NewIn = False

ErrorHandler:
        Exit Sub
    End Sub
    Sub oberfl_M_1N()
        On Error GoTo ErrorHandler
        ' Sets the shared stufe field before calling oberflkopfN(False); oberfl_M_2N differs only
        ' in "m2" and its message title.
        stufe = "m1"
        oberflkopfN(False)

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner + " - oberfl_M_1N")
            Err.Clear()
        End If
        Exit Sub
    End Sub
    Sub oberfl_M_2N()
        On Error GoTo ErrorHandler
        stufe = "m2"
        oberflkopfN(False)

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner + " - oberfl_M_2N")
            Err.Clear()
        End If
        Exit Sub
    End Sub

End Class
