' Backs a Windows Forms window whose list ListViewVariables holds named variables that the user
' can write into the CAD session through basCADComDotNET.SetVariable. Reference values come from
' an XML file read into ds2: by default ANTLOG-Variables.xml in basInit.AppPathTools, or any file
' picked with Open. xmlds2 remembers that path so Reload can read the same file again. On Load the
' default file is read at once, and a timer calls LoadData about two seconds later. Sync and
' double-click both write values through EditItem, the diff button filters or rebuilds the list,
' and CAD drawing changes are passed on as DwgChanged.
Imports System.Windows.Forms
Imports System.IO
Imports System.Data
Imports System.Collections
Imports gmap.cad
Imports gmdb.mdb

Public Class clsVariables
    Event DwgChanged()
    Public Shadows RestoreMe As Boolean = False

    ' ******************************************************************************************************
    ' ******************************************************************************************************
    Public WithEvents cev As CADEvents
    Dim ds1 As DataSet = Nothing
    Dim ds2 As DataSet = Nothing
    Dim xmlds2 As String = ""

    ''' <summary>
    ''' Interval and start are set in the Load handler; each Tick stops it, so it fires once per
    ''' start.
    ''' </summary>
    Private WithEvents t1 As Timer ' zur Verzögerung der LoadData
    ''' <summary>
    ''' German texts shown in the message boxes and the input box; only the title is public.
    ''' </summary>
    Public txTitle As String = "ANTLOG - Variablenmanager"
    Private txWarning As String = "Möchten Sie alle markierten Einstellungen übernehmen?"
    Private txReplace As String = "Bestehende Datei ersetzen?"
    Private txTotal As String = "Total"
    Private txVariables As String = "Variablen"
    Private txDiff As String = "unterschiedlich"
    Private txNewvalue As String = "Neuer Wert für"
    Private txError As String = "Fehlgeschlagen"


    Private Sub clsVariables_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Interval is in milliseconds, so LoadData runs about two seconds after the form loads;
        ' the default XML is read before that.
        t1 = New Timer()
        t1.Interval = 2000
        GetDs2()
        t1.Start()
    End Sub


    ''' <summary>
    ''' With no argument it reads the default file and records its path in xmlds2. With a path it
    ''' leaves xmlds2 untouched, so Open sets xmlds2 itself afterwards.
    ''' </summary>
    Private Sub GetDs2(Optional ByVal xmlFile As String = Nothing)

        Try

            If xmlFile Is Nothing Then
                xmlFile = basInit.AppPathTools & "\ANTLOG-Variables.xml"
                xmlds2 = xmlFile
            End If


            ' A missing file is not treated as an error and leaves ds2 unchanged.
            If Not File.Exists(xmlFile) Then
                Exit Sub
            End If


            ' ds2 is replaced only after ReadXml succeeds, so a read that throws leaves the
            ' previous table in place and shows an error message.
            Dim dsNew As New DataSet()
            dsNew.ReadXml(xmlFile)
            ds2 = dsNew

        Catch ex As Exception
            MsgBox(txError, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    Private Sub LoadData()

        ' ******************************************************************************************************
        ' Load Data
        ' ******************************************************************************************************

    End Sub
    ' ******************************************************************************************************
    ' Select All Items
    Private Sub ToolStripButtonSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonSelect.Click
        For Each lvi As ListViewItem In ListViewVariables.Items
            ' Only items with an image index above 0 get checked; others keep their current state.
            If lvi.ImageIndex > 0 Then
                lvi.Checked = True
            End If
        Next
    End Sub

    ' ******************************************************************************************************
    ' Unselect All Items
    Private Sub ToolStripButtonUnselect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonUnselect.Click
        For Each lvi As ListViewItem In ListViewVariables.Items
            lvi.Checked = False
        Next
    End Sub


    ' ******************************************************************************************************
    ' Sync
    Private Sub ToolStripButtonSync_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonSync.Click
        Try


            ' 4096 + 4 is MsgBoxStyle.SystemModal plus YesNo, so the question stays on top and
            ' only Yes starts the sync.
            If MsgBox(txWarning, 4096 + 4, txTitle) = MsgBoxResult.Yes Then

                Me.Cursor = Cursors.WaitCursor


                For i = 0 To ListViewVariables.Items.Count - 1
                    Dim lvi As ListViewItem = ListViewVariables.Items(i)
                    If lvi.Checked Then
                        ' The text of column 2 (the standard value) becomes the new value for each
                        ' checked item. EditItem's result is not looked at, so the loop goes on
                        ' past an item that fails.
                        Dim val2 As String = lvi.SubItems(2).Text ' Standard
                        EditItem(lvi, val2)
                    End If
                Next

                LoadData()
            End If


        Catch ex As Exception
        Finally
            ' The Finally block puts the cursor back even when the loop throws and the Catch
            ' swallows the exception.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The item's main text is the variable name. Any exception from SetVariable ends as False, so
    ''' callers only need to check the result.
    ''' </summary>
    Private Function EditItem(ByVal lvi As ListViewItem, ByVal val2 As String) As Boolean
        Try
            Dim val1 As String = lvi.Text
            If basCADComDotNET.SetVariable(val1, val2) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function


    ' ******************************************************************************************************
    ' Reload
    Private Sub ToolStripButtonReload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonReload.Click
        If xmlds2 <> "" Then
            GetDs2(xmlds2)
        End If

        ' Unchecking the diff button raises CheckedChanged, and that handler calls LoadData in its
        ' Else branch, so the list is rebuilt exactly once on either path.
        If ToolStripButtonDiff.Checked Then
            ToolStripButtonDiff.Checked = False
        Else : LoadData()
        End If


    End Sub

    ' ******************************************************************************************************
    ' Save XML
    Private Sub ToolStripButtonSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonSave.Click
        Dim NewFile As String = Common.SaveFile("", ".xml")
        If NewFile <> "" Then
            ' An existing file is renamed to name.xml.bak, replacing an older backup, before the
            ' data set is written.
            If File.Exists(NewFile) Then
                Dim bak As String = NewFile & ".bak"
                If File.Exists(bak) Then
                    File.Delete(bak)
                End If
                File.Move(NewFile, bak)
            End If
            ' WriteSchema puts the schema into the file with the data, so ReadXml in GetDs2 can
            ' rebuild the same column types.
            ds1.WriteXml(NewFile, XmlWriteMode.WriteSchema)
        End If
    End Sub

    ' ******************************************************************************************************
    ' Open XML
    Private Sub ToolStripButtonOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonOpen.Click
        Try
            Dim OpenFile As String = Common.OpenFile("", ".xml")
            If OpenFile <> "" Then
                If File.Exists(OpenFile) Then
                    GetDs2(OpenFile)
                    xmlds2 = OpenFile
                    LoadData()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ' ******************************************************************************************************
    ' Show only differences
    Private Sub ToolStripButtonDiff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDiff.CheckedChanged

        Dim bt As ToolStripButton = DirectCast(sender, ToolStripButton)
        If bt.Checked Then
            ' Matching items are collected first because the Items collection is cleared before
            ' they are added back.
            Dim al As New ArrayList()
            With ListViewVariables
                For i = 0 To .Items.Count - 1
                    Dim lvi As ListViewItem = .Items(i)
                    ' Only items with image index 3 stay in the list.
                    If lvi.ImageIndex = 3 Then
                        al.Add(lvi)
                    End If
                Next
                .Items.Clear()
                If al.Count > 0 Then
                    For i = 0 To al.Count - 1
                        .Items.Add(al(i))
                    Next
                End If
            End With
        Else
            LoadData()

        End If

    End Sub

    ' ******************************************************************************************************
    ' Timer Event Reload delayed
    Private Sub t1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles t1.Tick
        t1.Stop()
        LoadData()
    End Sub

    ''' <summary>
    ''' With no item selected, SelectedItems(0) throws and the Catch shows the error message.
    ''' </summary>
    Private Sub ListViewVariables_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewVariables.DoubleClick
        Try


            Dim lvi As ListViewItem = ListViewVariables.SelectedItems(0)
            Dim val1 As String = lvi.Text
            Dim val2 As String = InputBox(txNewvalue & " " & val1 & ": ", txTitle)
            ' An empty answer, which is also what Cancel returns, falls through to the error
            ' message just like a failed write.
            If val2 <> "" Then
                If EditItem(lvi, val2) Then
                    ' Only after a successful write is column 1 updated with the value the user
                    ' typed.
                    lvi.SubItems(1).Text = val2
                    Exit Sub
                End If
            End If
            MsgBox(txError, MsgBoxStyle.SystemModal)


        Catch ex As Exception
            MsgBox(txError, MsgBoxStyle.SystemModal)

        End Try
    End Sub

    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As GrxCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub

End Class
