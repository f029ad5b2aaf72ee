' Compares the CAD system variables currently read through basCADComDotNET with reference values
' loaded from an XML file, and lets the user write reference values into the CAD session. On load,
' GetDs2 fills ds2 with the reference set, and a two-second timer defers the first LoadData.
' LoadData rebuilds the list view from ds1 and marks each row whose reference value differs.
' Toolbar actions check marked rows, apply checked reference values through EditItem, reload or
' open a reference file, save current values and filter to differences, and each change to the
' data ends in LoadData.
Imports System.Diagnostics
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports System.IO
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports System.Data

Public Class clsVariables
    ''' <summary>
    ''' Raised from cev's DrawingChanged handler, so listeners need only this class rather than
    ''' CADEvents.
    ''' </summary>
    Public Event DwgChanged()
    Public RestoreMe As Boolean = False

#Region "CAD Events"
    Public WithEvents cev As CADEvents

    Private Sub cev_DrawingChanged(sender As Object, e As DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub
#End Region

    ''' <summary>
    ''' ds1 holds the current variables from the last LoadData and ds2 the reference values; only
    ''' each set's first table is read, using its "name" and "value" columns.
    ''' </summary>
    Private ds1 As System.Data.DataSet = Nothing
    Private ds2 As System.Data.DataSet = Nothing
    Private WithEvents t1 As System.Windows.Forms.Timer

    Private xmlds2 As String = ""
    ''' <summary>
    ''' The timer is started after GetDs2 so that the reference set is already loaded when the first
    ''' tick calls LoadData.
    ''' </summary>
    Private Sub clsVariables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        t1 = New System.Windows.Forms.Timer
        t1.Interval = 2000
        GetDs2()
        t1.Start()

    End Sub

    ''' <summary>
    ''' Without an argument the default path is used and remembered in xmlds2; callers that pass a
    ''' path set xmlds2 themselves.
    ''' </summary>
    Private Sub GetDs2(Optional xmlFile As String = Nothing)
        Try
            If xmlFile Is Nothing Then
                xmlFile = basInit.AppPathTools & "\ANTLOG-Variables.xml"
                Me.xmlds2 = xmlFile
            End If
            ' If the file is missing or unreadable, ds2 keeps its previous table, and read errors are shown.
            If System.IO.File.Exists(xmlFile) Then
                Dim dsNew As New System.Data.DataSet()
                dsNew.ReadXml(xmlFile)
                ' A file that parses but yields no table is reported as a failure, so ds2 is
                ' replaced only by a set that has the Tables(0) LoadData reads.
                If dsNew.Tables.Count = 0 Then Throw New System.Data.DataException(xmlFile)
                ds2 = dsNew
            End If
        Catch ex As System.Exception
            MsgBox(txError & ": " & ex.Message, MsgBoxStyle.SystemModal, txTitle)
        End Try
    End Sub

#Region "init Varliste"
    ' lesen der Daten
    Public txTitle As String = "ANTLOG - Variablenmanager"
    Private txWarning As String = "Möchten Sie alle markierten Einstellungen übernehmen?"
    Private txReplace As String = "Bestehende Datei ersetzen?"
    Private txTotal As String = "Total"
    Private txVariables As String = "Variablen"
    Private txDiff As String = "unterschiedlich"
    Private txNewvalue As String = "Neuer Wert für"
    Private txError As String = "Fehlgeschlagen"

    ''' <summary>
    ''' Subitem 1 holds the current value and subitem 2 the reference value, and ImageIndex 3 marks
    ''' a difference, counted in c1.
    ''' </summary>
    Private Sub LoadData()
        Dim varname As String = ""
        Dim varvalue As String = ""
        Dim c1 As Integer = 0
        Try
            Me.Cursor = Cursors.WaitCursor
            ds1 = basCADComDotNET.ReadVariables
            Me.ListViewVariables.Items.Clear()
            For c As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                Dim dr As DataRow = ds1.Tables(0).Rows(c)
                Dim lvi As New ListViewItem
                varname = dr("name")
                lvi.Text = varname
                lvi.ImageIndex = 0
                lvi.Checked = False
                varvalue = dr("value")
                lvi.SubItems.Add(varvalue)
                ' standard
                Dim varStd As String = ""
                If Not ds2 Is Nothing Then
                    ' Doubling single quotes keeps a name such as O'X valid inside the quoted
                    ' Select expression, as O''X.
                    Dim sv As String = dr("name").ToString.Replace("'", "''")
                    Dim dr2() As DataRow = ds2.Tables(0).Select("name like '" & sv & "'")
                    If dr2.Count > 0 Then
                        varStd = dr2(0)("value").ToString
                        ' An empty reference never marks a row: a current "1" against a reference
                        ' "0" gets image 3 and is counted, but against "" it keeps image 0.
                        If varvalue <> varStd And varStd <> "" Then
                            lvi.ImageIndex = 3
                            c1 = c1 + 1
                        End If
                    End If

                End If

                lvi.SubItems.Add(varStd)
                ListViewVariables.Items.Add(lvi)
            Next
            ' Items are sorted by their text, the variable name, once all rows are added.
            Me.ListViewVariables.Sorting = Windows.Forms.SortOrder.Ascending
            Me.ListViewVariables.Sort()
            Dim count As Integer = ds1.Tables(0).Rows.Count
            ' For example, 250 rows with 12 marked show "Total 250 Variablen - 12
            ' unterschiedlich".
            Me.LabelCount.Text = Me.txTotal & " " & count.ToString & " " & Me.txVariables & " - " & c1.ToString & " " & Me.txDiff
        Catch ex As System.Exception
            Debug.Print("LoadData " & varname & "-" & varvalue & ": " & Err.Description)
            MsgBox(Me.txError & ": " & ex.Message, MsgBoxStyle.SystemModal, Me.txTitle)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region
#Region "Toolstrip Menu"

    Private Sub ToolStripButtonSelect_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSelect.Click
        For Each lvi As ListViewItem In Me.ListViewVariables.Items
            ' LoadData sets ImageIndex to 0 or 3, so this checks exactly the rows marked as
            ' different.
            If lvi.ImageIndex > 0 Then
                lvi.Checked = True
            End If
        Next
    End Sub

    Private Sub ToolStripButtonUnselect_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonUnselect.Click
        For Each lvi As ListViewItem In Me.ListViewVariables.Items
            lvi.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Writes each checked row's reference value to the CAD session, then rereads everything so the
    ''' list shows the values the session now reports.
    ''' </summary>
    Private Sub ToolStripButtonSync_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSync.Click
        Try
            If MsgBox(txWarning, MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo, txTitle) = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                For i As Integer = 0 To Me.ListViewVariables.Items.Count - 1
                    Dim lvi As ListViewItem = Me.ListViewVariables.Items(i)
                    If lvi.Checked Then
                        Dim val2 As String = lvi.SubItems(2).Text
                        EditItem(lvi, val2)
                    End If
                Next
                LoadData()    'Listview updaten
            End If
        Catch ex As System.Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when SetVariable reports success, and an exception also yields False, so
    ''' callers need only test the result.
    ''' </summary>
    Private Function EditItem(lvi As ListViewItem, val2 As String) As Boolean 'rückmelden ob geändert
        Try
            Dim fld2 As String = lvi.Text
            If basCADComDotNET.SetVariable(fld2, val2) Then
                Return True
            End If
            Return False
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unchecking the diff button raises its CheckedChanged handler, which already calls LoadData,
    ''' so the Else branch avoids loading twice.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonReload.Click
        If Me.xmlds2 <> "" Then
            GetDs2(xmlds2)
        End If
        If Me.ToolStripButtonDiff.Checked Then
            Me.ToolStripButtonDiff.Checked = False
        Else
            Me.LoadData()
        End If
    End Sub

    ''' <summary>
    ''' Writes the current variables with their schema, and an existing file is first moved to a
    ''' .bak file, which replaces any older backup.
    ''' </summary>
    Private Sub ToolStripButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonSave.Click
        Dim sfile As String = Common.SaveFile("", ".xml")
        If sfile <> "" Then
            If System.IO.File.Exists(sfile) Then
                Dim sbackup As String = sfile & ".bak"
                If System.IO.File.Exists(sbackup) Then
                    System.IO.File.Delete(sbackup)
                End If
                System.IO.File.Move(sfile, sbackup)
            End If

            ds1.WriteXml(sfile, XmlWriteMode.WriteSchema)

        End If

    End Sub

    ''' <summary>
    ''' The chosen path is stored in xmlds2 so that a later Reload rereads this file instead of the
    ''' default one.
    ''' </summary>
    Private Sub ToolStripButtonOpen_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonOpen.Click
        Try
            Dim sFile As String = Common.OpenFile("", ".xml")
            If sFile <> "" Then
                If System.IO.File.Exists(sFile) Then
                    GetDs2(sFile)
                    Me.xmlds2 = sFile
                    LoadData()
                End If
            End If

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' When checked, the marked items are collected first, and the list is then cleared and
    ''' refilled with them. Unchecking restores the full list through LoadData.
    ''' </summary>
    Private Sub ToolStripButtonDiff_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonDiff.CheckedChanged
        Dim tb As ToolStripButton = CType(sender, ToolStripButton)
        If tb.Checked Then
            Dim ary As New ArrayList
            With ListViewVariables
                ' keep difs
                For c As Integer = 0 To .Items.Count - 1
                    Dim item As ListViewItem = .Items(c)
                    If item.ImageIndex = 3 Then
                        ary.Add(item)
                    End If
                Next
                .Items.Clear()
                If ary.Count > 0 Then
                    For i As Integer = 0 To ary.Count - 1
                        .Items.Add(ary(i))
                    Next
                End If
            End With
        Else
            LoadData()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Stopping the timer at the first tick turns it into a one-shot delay for the initial load.
    ''' </summary>
    Private Sub t1_Tick(sender As System.Object, e As System.EventArgs) Handles t1.Tick
        t1.Stop()
        LoadData()
    End Sub

    ''' <summary>
    ''' An empty input is treated as a cancel. On success only the displayed current value changes,
    ''' and the difference mark stays as it is until the next LoadData.
    ''' </summary>
    Private Sub ListViewVariables_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ListViewVariables.DoubleClick
        Try
            Dim lvi As ListViewItem = ListViewVariables.SelectedItems(0)
            Dim fld1 As String = lvi.Text
            Dim neuval As String = InputBox(Me.txNewvalue & " " & fld1 & ": ", Me.txTitle)
            If neuval <> "" Then
                Dim val As String = neuval
                If EditItem(lvi, val) Then
                    lvi.SubItems(1).Text = neuval
                    Exit Sub
                End If
                MsgBox(Me.txError, MsgBoxStyle.SystemModal)
            End If
        Catch ex As System.Exception
            MsgBox(Me.txError, MsgBoxStyle.SystemModal)
        End Try

    End Sub
End Class
