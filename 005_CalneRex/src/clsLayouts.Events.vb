' Event handlers for a docked control that lists drawing layouts in ListView2 and editable header
' values in ListView1, driven by toolbar buttons, context menu items, keys and document events
' from cev. Most handlers stop the polling Timer1, open a dialog or act on the selected items,
' reload the list through DbDrawingReload and restart the timer in a Finally block. The timer tick
' is the central trigger: it skips while no document is active or a command is running. On its
' first pass it binds the current drawing, the document handlers and the COM application object,
' then reloads whenever clsDbTools reports database changes. In LiteMode the XML database path is
' cleared before reloading.
Imports System.Threading
Imports System.Windows.Forms.VisualStyles

Imports CalneRex.Modifier

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Imports System.Data
Imports System.Data.Odbc


Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

#Region "events"
#End Region

#Region "delegates"
    Private Delegate Sub DelgCLayout()
    Private Delegate Sub DelgFillList()
    Private Delegate Sub DelgDbReload()
    Public Delegate Sub DwgChangedEventHandler()
#End Region

#Region "Declarations"

#End Region

#Region "Ribbon &Toolbar"
    ''' <summary>
    ''' Opens frmNewLayout modally with the cached datasets and clsDbTools, then writes the document
    ''' datasets back, refreshes and reloads the list.
    ''' </summary>
    Private Sub ToolStripButtonNewLayout_Click(sender As System.Object, e As System.EventArgs) _
        Handles ToolStripButtonNewLayout.Click
        Dim DwgFullName As String
        Dim MyNewLayout = New frmNewLayout
        MyNewLayout.TopMost = True

        ' Translation runs in its own Try so that a failure there still lets the dialog open.
        Try
            Dim myTrans As New ANT_Trans.transLang
            myTrans.Init(Lang, MyNewLayout, xmlpath)
            myTrans.Dispose()
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

        ' An unsaved drawing has an empty FullName, and the dialog needs a real path as ActiveDwg,
        ' so the user is asked to save first.
        DwgFullName = Acad.ActiveDocument.FullName.ToString
        If DwgFullName = "" Then
            MsgBox(txSavefirst, MsgBoxStyle.SystemModal, txTitle)
            Exit Sub
        End If

        Try
            ' Stopping the timer keeps a polling reload from running while the dialog works on the
            ' shared datasets; the Finally block decides how polling resumes.
            Timer1.Stop()

            If DwgFullName = "" Then Exit Sub
            Cursor = Cursors.WaitCursor
            ' UpdateDbChanges is called both before the dialog gets the datasets and again after
            ' its edits have been written back.
            clsDbTools.UpdateDbChanges()
            MyNewLayout.dsOptions = clsDbTools.dsPluginData
            MyNewLayout.dsFolderData = clsDbTools.dsFoldersData
            MyNewLayout.dsFolders = clsDbTools.dsFolders
            MyNewLayout.dsFoldersAddress = clsDbTools.dsFoldersAddrAllocation
            MyNewLayout.dsFiles = clsDbTools.dsFiles
            ' These two document datasets are the ones written back by the UpdateDbTable calls
            ' once the dialog closes.
            MyNewLayout.dsDocuments = dsDocumentsList
            MyNewLayout.dsDocumentsData = dsDocumentsDataList

            MyNewLayout.ActiveDwg = DwgFullName
            MyNewLayout.DbTools = clsDbTools
            If LiteMode Then MyNewLayout.Smallmode = True
            Cursor = Cursors.Default
            MyNewLayout.TopMost = True
            MyNewLayout.ShowDialog()

            'Update Database DWGnames of renamed drawings
            clsDbTools.UpdateDbTable(dsDocumentsList, Nothing)
            ' Only the documents-data call names the notes tables; the documents-list call passes
            ' Nothing for this argument.
            Dim mostwantedTables() As String = {"tbFoldersNotes", "tbFilesNotes", "tbDocumentsNotes"}
            clsDbTools.UpdateDbTable(dsDocumentsDataList, mostwantedTables)

            clsDbTools.UpdateDbChanges()

            DbDrawingReload()

            Debug.Print("FillList2 complete")

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            ' Disposing in Finally releases the form even when an error has been shown.
            MyNewLayout.Dispose()

            Cursor = Cursors.Default

            ' Both branches leave the timer running: ThreadReload restarts it in its own Finally,
            ' while the non-Lite path starts it directly.
            If LiteMode Then
                'auf Häkchen machen. Lade ohne button 4
                clsDbTools.xmlDb = ""
                ThreadReload()
            Else
                Timer1.Start()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Also bound to the context menu Delete item; without a selection it only shows a message,
    ''' otherwise DeleteList2Item does the work.
    ''' </summary>
    Private Sub ToolStripButtonDelLayout_Click(sender As System.Object, e As System.EventArgs) _
        Handles ToolStripButtonDelLayout.Click, ToolStripMenuItemDelete.Click

        Try
            If ListView2.SelectedItems.Count = 0 Then
                MsgBox(txNoSelected, MsgBoxStyle.SystemModal, Me.txTitle)
                Exit Sub
            End If

            DeleteList2Item()

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, Me.txTitle)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Collects the Tag string of every selected item, in selection order, and passes them to
    ''' ChangeDocument. The timer is stopped before the empty-selection exit, and Finally restarts
    ''' it on that path too.
    ''' </summary>
    Private Sub ToolStripButtonProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ToolStripButtonProperties.Click, ToolStripMenuItemProp.Click

        Try
            Timer1.Stop()

            If ListView2.SelectedItems.Count <= 0 Then Exit Sub
            ' VB array bounds are inclusive, so Count - 1 gives exactly one slot per item: three
            ' selected items fill Dr(0) to Dr(2).
            Dim Dr(ListView2.SelectedItems.Count - 1) As String
            For p = 0 To Dr.Length - 1
                Dr(p) = ListView2.SelectedItems.Item(p).Tag
            Next
            ChangeDocument(Dr)

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        Finally
            Timer1.Start()
        End Try

    End Sub
    ''' <summary>
    ''' Adds a note through List2NewNote with polling paused; Finally restarts the timer even when
    ''' an error is swallowed.
    ''' </summary>
    Private Sub ToolStripButtonNewIndex_Click(sender As System.Object, e As System.EventArgs) _
        Handles ToolStripButtonNewIndex.Click, ToolStripMenuItemIndex.Click

        Try
            Timer1.Stop()
            List2NewNote()
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same Tag array as the properties handler and hands it to ReadLayouts, but leaves
    ''' the timer running.
    ''' </summary>
    Private Sub ToolStripButtonReadAll_Click(sender As System.Object, e As System.EventArgs) _
        Handles ToolStripButtonReadAll.Click, ToolStripMenuItemImport.Click

        Try


            If ListView2.SelectedItems.Count = 0 Then Exit Sub
            Dim Dr(ListView2.SelectedItems.Count - 1) As String
            For p = 0 To ListView2.SelectedItems.Count - 1
                Dr(p) = ListView2.SelectedItems.Item(p).Tag
            Next
            ReadLayouts(Dr)

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, Me.txTitle)
        End Try

    End Sub

    <STAThread()> _
    Private Sub ToolStripButtonNewDwg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ToolStripButtonNewDwg.Click
        ' Lets the user create a drawing in the folder that holds the current drawing, then
        ' reloads the list only if the dialog reports OK.
        Dim FolderName As String

        Try

            Timer1.Stop()

            FolderName = clsDbTools.SearchParent(MyDwg)
            'mit Sicherheit ist das Folder Object in der lsbFolders2 fälschlicher Weise gesetzt
            'deshalb feststellen, ob es in der Datenbank überhaupt vorhanden ist

            Dim frm As New frmFileselect
            Dim myTrans As New ANT_Trans.transLang
            myTrans.Init(Lang, frm, xmlpath)
            myTrans.Dispose()


            ' Mode and Folder must be set before ShowDialog, because they configure the dialog for
            ' a new file in that folder.
            frm.Mode = "NewFile"
            frm.Folder = FolderName
            frm.clsDbTools = clsDbTools
            Dim erg As DialogResult = frm.ShowDialog()
            ' The result is kept in erg, so the form can be disposed before the result is checked.
            frm.Dispose()

            If erg = Windows.Forms.DialogResult.OK Then
                DbDrawingReload()
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try

    End Sub
#End Region

#Region "DbUpdate events"
    ''' <summary>
    ''' DwgChanged is raised on every document switch, even when no drawing is active; the list
    ''' reloads only while the control is enabled.
    ''' </summary>
    Public Sub DrawingChanged(ByVal sender As System.Object, ByVal e As DocumentCollectionEventArgs) _
        Handles cev.DrawingChanged

        Dim ActiveDwg As String

        ActiveDwg = GetActiveDwg()

        RaiseEvent DwgChanged()

        If ActiveDwg = "" Then Exit Sub

        If Me.Enabled Then
            Reload()
        Else
            ' Your currenty working in a form, changes will be loaded with form closing
            ' Changes to DB by this tool will be written immediately
            ' Changes to DB external will be written as soon as this Control is visible again
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to SAVEAS and QSAVE. It reloads when the active name no longer matches MyDwg,
    ''' ignoring case: saving A.dwg as B.dwg reloads, while saving A.dwg again, or only changing its
    ''' case, does not.
    ''' </summary>
    Public Sub LockModeChanged(ByVal sender As System.Object, ByVal e As DocumentLockModeChangedEventArgs) _
        Handles cev.LockModeChanged

        'https://forums.autodesk.com/t5/NET/Get-filename-of-active-document/td-p/2539801

        Dim aDwg As String

        If e.GlobalCommandName = "#SAVEAS" Or e.GlobalCommandName = "#QSAVE" Then
            aDwg = GetActiveDwg()
            If Not MyDwg.ToLower = aDwg.ToLower Then Reload()
        End If
    End Sub

    ''' <summary>
    ''' Shared reload path for the timer, the document events and the settings dialog. It
    ''' re-registers document handlers if cev is not started and, in LiteMode, unlocks and clears
    ''' the XML database path before DbDrawingReload.
    ''' </summary>
    Public Sub Reload()
        Try
            Timer1.Stop()
            If Not cev.Started Then  ' classes are reloaded
                cev.AddDocumentHandlers()
            End If
            'on a class reload the db-load will be triggered on the mainthread; to avoid thowing exceptions, stop the trigger
            If LiteMode Then
                UnlockXmlDb()
                clsDbTools.xmlDb = ""
            End If


            DbDrawingReload()

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            Timer1.Start()
        End Try
    End Sub

#Region "Timer"
    ''' <summary>
    ''' Timer1Running keeps a tick that arrives while an earlier one is still inside its body, for
    ''' example while its message box is open, from running the body again.
    ''' </summary>
    Private Sub Timer1_Elapsed(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        Dim myDocument As ZwSoft.ZwCAD.ApplicationServices.Document
        Dim aCMDNAMES As String
        Dim aDwg As String

        If Timer1Running Then Exit Sub

        myDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If myDocument Is Nothing Then
            Timer1Running = False
            Exit Sub
        End If

        ' A non-empty CMDNAMES means a command is in progress, so the tick does nothing rather
        ' than reload in the middle of a command.
        aCMDNAMES = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")
        If Not aCMDNAMES = "" Then
            Timer1Running = False
            Exit Sub
        End If

        Try
            Timer1Running = True

            ' Runs once. If there is no full name, the document's Name stands in for it. A drawing
            ' other than MyDwg becomes MyDwg and is reloaded; for the same drawing, the list
            ' reloads only when the database reports changes.
            If FirstLoad Then
                aDwg = GetCurrentDrawingFullname()
                If aDwg = "" Then aDwg = myDocument.Name
                If Not aDwg.ToLower = MyDwg.ToLower Then
                    'chk if handlers for dwgchange should be triggert by timerevent
                    MyDwg = aDwg
                    Reload()
                Else
                    If clsDbTools.CheckDbChanges = True Then
                        'use thread reload for better performance
                        ThreadReload()
                    End If
                End If

                If Not cev.Started Then cev.AddDocumentHandlers() 'Used to select all Documents

                ' GetObject with no path attaches to the running application instance through its
                ' ProgID; Acad and MyDoc are then used by the other handlers.
                Acad = GetObject(, "ZwCAD+.Application")

                MyDoc = Acad.ActiveDocument

                FirstLoad = False
            End If

            ' Checked on every tick, including the first, so a first tick can reload twice when
            ' changes are pending.
            If clsDbTools.CheckDbChanges = True Then
                ThreadReload()
            End If
            ' Once a tick gets this far without an error, polling runs at most every 3000 ms,
            ' whatever interval was set before.
            If Timer1.Interval > 3000 Then Timer1.Interval = 3000

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox("Timer1: " & Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' Clearing the flag in Finally ensures that an exception does not leave every later
            ' tick skipped.
            Timer1Running = False
        End Try

    End Sub

    ''' <summary>
    ''' Runs DbDrawingReload synchronously on the calling thread, with the timer stopped so that no
    ''' tick starts during the reload.
    ''' </summary>
    Private Sub ThreadReload()
        Try
            'Wait 1 Timerevents, if db-write is not completed
            Timer1.Stop()
            DbDrawingReload()

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            Timer1.Start()

        End Try
    End Sub
#End Region

#End Region

#Region "Control Events"

#Region "ListView2"
    ''' <summary>
    ''' Tags have the form layout@/drawingpath. For "L1@/D.dwg", IndexOf gives 2 (zero-based), so
    ''' Mid(aStr, 1, 2) is "L1", and Mid(aStr, 5), which is one-based, is "D.dwg". A tag without
    ''' "@/" makes Mid fail, which lands in the outer Catch as txErrorOther.
    ''' </summary>
    Private Sub ListView2_DoubleClick(sender As Object, e As System.EventArgs) Handles ListView2.DoubleClick

        Dim DocName As String, LayoutName As String

        If Not ListView2.SelectedItems.Count > 0 Then Exit Sub
        ' Items showing image 7 do nothing on double-click.
        If ListView2.SelectedItems(0).ImageIndex = 7 Then Exit Sub


        Try
            Dim aStr As String = ListView2.SelectedItems(0).Tag
            LayoutName = Mid(aStr, 1, aStr.IndexOf("@/"))
            DocName = Mid(aStr, aStr.IndexOf("@/") + 3)

            ' CheckZcadDocument gives the already open document or Nothing; a closed drawing is
            ' opened from disk, with a warning if it opened read-only.
            Common.AcDoc = CheckZcadDocument(DocName)

            If Common.AcDoc Is Nothing Then
                Acad.Documents.Open(DocName)

                If Acad.ActiveDocument.ReadOnly Then MsgBox("Layoutmanager: " & txWriteProtectedAcad, MsgBoxStyle.SystemModal, txTitle)
            Else
                Common.AcDoc.Activate()
            End If

            ' Layout activation has its own Try so that a layout failure shows txLayoutError
            ' instead of the drawing error messages.
            Dim doc As ZWCAD.ZcadDocument = Acad.ActiveDocument
            Try
                If IsLayoutExist(LayoutName) Then
                    Dim oLayout As ZWCAD.ZcadLayout = doc.Layouts.Item(LayoutName)

                    If Not IsNothing(oLayout) Then
                        doc.ActiveLayout = oLayout
                    End If
                End If
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                MsgBox(txLayoutError, MsgBoxStyle.SystemModal, txTitle)
                Exit Sub
            End Try

        Catch ex As System.Exception

            ' Only this error number maps to txErrorDrawing; any other error gets the message with
            ' a help button.
            If Err.Number = -2145320825 Then
                MsgBox(txErrorDrawing, MsgBoxStyle.SystemModal, txTitle)
            Else
                MsgBox(txErrorOther, MsgBoxStyle.MsgBoxHelp, txTitle)
            End If

            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' While FirstLoad is set, before the first timer tick finishes its setup, column changes are
    ''' not saved.
    ''' </summary>
    Private Sub ListView2_ColumnReordered(sender As Object, e As System.Windows.Forms.ColumnReorderedEventArgs) Handles ListView2.ColumnReordered
        'Save column order and width to provide reload after restart
        If FirstLoad Then Exit Sub
        SaveSettings()
    End Sub

    Private Sub ListView2_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListView2.ColumnWidthChanged
        'Save column order and width to provide reload after restart
        If FirstLoad Then Exit Sub
        SaveSettings()
    End Sub

    ''' <summary>
    ''' F2 opens properties, F5 reloads, Del deletes, Ins creates a layout, Enter opens the layout,
    ''' Ctrl+A selects all and Esc clears the selection.
    ''' </summary>
    Private Sub ListView2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ListView2.KeyDown

        ' The handlers are called with Nothing for sender and e, so they must not use them.
        If e.KeyValue = Keys.F2 Then
            ToolStripButtonProperties_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.F5 Then
            ' A manual reload pauses the timer, as the other reload paths do.
            Timer1.Stop()
            DbDrawingReload()
            Timer1.Start()
        ElseIf e.KeyValue = Keys.Delete Then
            ToolStripButtonDelLayout_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Insert Then
            ToolStripButtonNewLayout_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.Enter Then
            ListView2_DoubleClick(Nothing, Nothing)
        ElseIf (e.Control And e.KeyCode = Keys.A) Then
            'select all
            For Each liItem As ListViewItem In ListView2.Items
                liItem.Selected = True
            Next
        ElseIf (e.KeyValue = Keys.Escape) Then
            For Each liItem As ListViewItem In ListView2.SelectedItems
                liItem.Selected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Esc clears the selection here as well as in KeyDown, so it works whichever key event reaches
    ''' the list.
    ''' </summary>
    Private Sub ListView2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles ListView2.KeyPress

        If (e.KeyChar = Chr(27)) Then 'Esc
            For Each liItem As ListViewItem In ListView2.SelectedItems
                liItem.Selected = False
            Next
        End If

    End Sub

    Private Sub ListView2_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
        Handles ListView2.SelectedIndexChanged

        ' Every selection change redraws the highlight of the current layout.
        HighlightCurrentLayoutListview()

    End Sub

#End Region

#Region "ListView1"


    ''' <summary>
    ''' Opens the options dialog, and on OK copies its LiteMode choice. The Finally block always
    ''' clears both document datasets and then restarts and reloads, even after Cancel, so the list
    ''' is rebuilt from empty datasets.
    ''' </summary>
    Private Sub ToolStripButtonSettings_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonSettings.Click
        'Show Form with settings:
        Dim aFrm As New frmLayoutOptions

        Try
            Timer1.Stop()

            Try
                Dim myTrans As New ANT_Trans.transLang
                myTrans.Init(Lang, aFrm, xmlpath)
                myTrans.Dispose()
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try

            aFrm.ShowDialog()
            If aFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                If aFrm.LiteMode Then
                    LiteMode = True
                Else
                    LiteMode = False
                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            aFrm.Dispose()
            dsDocumentsDataList = New DataSet(dataSetName:="dsDocumentsData")
            dsDocumentsList = New DataSet(dataSetName:="dsDocuments")
            Restart()
            Reload()

        End Try


    End Sub
    ''' <summary>
    ''' In LiteMode, a click on any row after the second lays TextBoxListview over that row's column
    ''' 1 for inline editing; lvItem keeps the row for the Leave handler.
    ''' </summary>
    Private Sub ListView1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        'e: "doubleClick" not working with editable ListView
        lvItem = ListView1.GetItemAt(e.X, e.Y)

        If Not lvItem Is Nothing Then

            'https://www.activevb.de/tipps/vb2008/tipp0182.html
            If lvItem.Index > 1 And LiteMode = True Then
                'bounds of the subitem
                Dim r As Rectangle = lvItem.SubItems(1).Bounds

                ' A subitem scrolled fully off to the left gets no editor.
                If (r.Left + ListView1.Columns(1).Width) < 0 Then Exit Sub
                'Size korrigieren
                If r.Left < 0 Then
                    ' A subitem partly scrolled off the left is clipped: with a 120 px column and
                    ' Left = -30 the box is 90 px wide at X = 2, and it is limited to the list
                    ' width when the column is wider.
                    If (r.Left + ListView1.Columns(1).Width) > ListView1.Width Then
                        r.Width = ListView1.Width
                        r.X = 0
                    Else
                        r.Width = ListView1.Columns(1).Width + r.Left
                        r.X = 2
                    End If
                Else
                    If ListView1.Columns(1).Width > ListView1.Width Then
                        r.Width = ListView1.Width
                        r.X = 2
                    Else
                        r.Width = ListView1.Columns(1).Width
                        r.X = 2
                    End If
                End If

                'The first column is not visible with r.X = 0
                r.Y = r.Y + ListView1.Top
                ' The box is shifted down by the list's Top and right by the width of column 0
                ' before it is positioned.
                r.X = r.X + ListView1.Columns(0).Width
                'assign the bounds to the TxtBox and show it:
                TextBoxListview.Bounds = r
                TextBoxListview.Text = lvItem.SubItems(1).Text
                TextBoxListview.Visible = True

                TextBoxListview.BringToFront()
                TextBoxListview.Focus()
                TextBoxListview.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Esc and Enter both only hide the box; the text is written back in the Leave handler.
    ''' </summary>
    Private Sub TextBoxListview_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxListview.KeyPress
        Select Case e.KeyChar
            Case Chr(27)  'ESC-Key
                If 1 = 1 Then
                    TextBoxListview.Visible = False
                Else
                    'Do nothing
                End If
            Case Chr(13)
                If 1 = 1 Then
                    TextBoxListview.Visible = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Copies the edited text into the row, maps rows 2 to 5 to KommNo, ProjectName, Arch and Bauh,
    ''' then calls SetKopfdaten. An edited row above 5 changes only the displayed text before
    ''' SetKopfdaten runs.
    ''' </summary>
    Private Sub TextBoxListview_Leave(sender As Object, e As System.EventArgs) Handles TextBoxListview.Leave
        lvItem.SubItems(1).Text = TextBoxListview.Text
        TextBoxListview.Visible = False
        'Save Form to drawing
        If lvItem.Index = 2 Then
            KommNo = TextBoxListview.Text
        ElseIf lvItem.Index = 3 Then
            ProjectName = TextBoxListview.Text
        ElseIf lvItem.Index = 4 Then
            Arch = TextBoxListview.Text
        ElseIf lvItem.Index = 5 Then
            Bauh = TextBoxListview.Text
        End If
        SetKopfdaten()

    End Sub
    Private Sub TextBoxListview_MouseCaptureChanged(sender As Object, e As System.EventArgs) Handles TextBoxListview.MouseCaptureChanged
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' LockForm runs before the XML database is unlocked.
    ''' </summary>
    Private Sub ToolStripButtonUnlockXml_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonUnlockXml.Click
        LockForm()
        UnlockXmlDb()
    End Sub

    ''' <summary>
    ''' Switches the active drawing to model space. The document is locked first, because the change
    ''' is made from a control button and not from a command.
    ''' </summary>
    Private Sub ButtonModel_Click(sender As Object, e As System.EventArgs) Handles ButtonModel.Click
        Dim MyDwg As ZwSoft.ZwCAD.ApplicationServices.Document
        MyDwg = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument()

        If MyDwg Is Nothing Then Exit Sub

        Dim db As ZwSoft.ZwCAD.DatabaseServices.Database
        db = MyDwg.Database
        ' lock the document
        Using dc As ZwSoft.ZwCAD.ApplicationServices.DocumentLock = MyDwg.LockDocument()
            ' Start a transaction
            Using trans As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                Try

                    Dim oLayoutManager As ZwSoft.ZwCAD.DatabaseServices.LayoutManager = _
                                    ZwSoft.ZwCAD.DatabaseServices.LayoutManager.Current
                    ' "Model" is the fixed name of the model space layout; the change takes effect
                    ' through the transaction commit below.
                    oLayoutManager.CurrentLayout = "Model"

                    trans.Commit()

                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                End Try
            End Using
        End Using
    End Sub
End Class
