' Provides a toolbar window for ZwCAD that sends the command text stored in each button's Tag to
' the command line, and shows and edits the scale and lock state of paper-space viewports. The cev
' events object drives the window: selection changes, CVPORT changes and view movement all refresh
' the scale combo and lock button from the selected or current viewport, and drawing changes are
' passed on as DwgChanged. Picking or typing a scale calls ChangeScale. The lock button flips its
' image Tag between "lock" and "unlock", and that Tag both sets the combo's enabled state and
' decides the value written to Viewport.Locked.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.DatabaseServices.TransactionManager
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Imports System.Windows.Forms.HelpNavigator
Imports System.Math

Public Class clsPowertools

    ''' <summary>
    ''' Raised with no arguments each time cev reports DrawingChanged, so listeners re-read whatever
    ''' depends on the active drawing.
    ''' </summary>
    Public Event DwgChanged()

    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to whatever instance is assigned; no
    ''' handler runs until cev holds an object.
    ''' </summary>
    Public WithEvents cev As CADEvents

    Private txStyles As String = "Bemaßungs-Stile"
    Private txCommands As String = "Bemaßungs-Befehle"
    ''' <summary>
    ''' Shown by ThCommand when CheckCommand reports that a command is still running.
    ''' </summary>
    Private txActiveCmd As String = "Bitte beenden Sie zuerst den aktuellen Befehl"
    Private txTitle As String = "Caldatec Powertools"

    ''' <summary>
    ''' Load sets the label texts and help keyword, and assigns button images. The dimension-style
    ''' buttons map one to one onto image indices 0 to 7. The command and layout buttons use a
    ''' fixed, non-sequential index map.
    ''' </summary>
    Private Sub clsPowertools_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ToolStripLabel2.Text = txStyles
        ToolStripLabel3.Text = txCommands

        hp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Powertools")

        ToolStripButtonDims1.Image = ImageListDimStyle.Images(0)
        ToolStripButtonDims2.Image = ImageListDimStyle.Images(1)
        ToolStripButtonDims3.Image = ImageListDimStyle.Images(2)
        ToolStripButtonDims4.Image = ImageListDimStyle.Images(3)
        ToolStripButtonDims5.Image = ImageListDimStyle.Images(4)
        ToolStripButtonDims6.Image = ImageListDimStyle.Images(5)
        ToolStripButtonDims7.Image = ImageListDimStyle.Images(6)
        ToolStripButtonDims8.Image = ImageListDimStyle.Images(7)

        Dim ImageListDcmd As System.Windows.Forms.ImageList
        ' Both command image lists are indexed the same way, so each must hold at least 15 images
        ' (index 14 is the highest used).
        If xCAD = "acad" Then
            ImageListDcmd = ImageListDimCmdAc
        Else
            ImageListDcmd = ImageListDimCmdZc
        End If

        ToolStripButtonDimCmd1.Image = ImageListDcmd.Images(7)
        ToolStripButtonDimCmd2.Image = ImageListDcmd.Images(8)
        ToolStripButtonDimCmd3.Image = ImageListDcmd.Images(6)
        ToolStripButtonDimCmd4.Image = ImageListDcmd.Images(5)
        ToolStripButtonDimCmd5.Image = ImageListDcmd.Images(4)
        ToolStripButtonDimCmd6.Image = ImageListDcmd.Images(3)
        ToolStripButtonDimCmd7.Image = ImageListDcmd.Images(2)
        ToolStripButtonDimCmd8.Image = ImageListDcmd.Images(10)
        ToolStripButtonDimCmd9.Image = ImageListDcmd.Images(9)
        ToolStripButtonDimCmd10.Image = ImageListDcmd.Images(1)
        ToolStripButtonDimCmd11.Image = ImageListDcmd.Images(0)

        ToolStripButtonLa1.Image = ImageListDcmd.Images(14)
        ToolStripButtonLa2.Image = ImageListDcmd.Images(12)
        ToolStripButtonLa3.Image = ImageListDcmd.Images(11)
        ToolStripButtonLa4.Image = ImageListDcmd.Images(13)

        ' The lock button starts out showing image 3 with Tag "unlock". The Tag lives on the Image
        ' object, so every later image swap sets the Tag again, or the toggle logic would see
        ' Nothing.
        ToolStripButtonLa5.Image = ImageListLock.Images(3)
        ToolStripButtonLa5.Image.Tag = "unlock"

        ' Filling the combo selects index 0, which raises SelectedIndexChanged. That handler only
        ' calls ChangeScale when IsStarting is false.
        FillComboScale()

    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub


    ''' <summary>
    ''' CVPORT changes when the user moves between the paper-space sheet and a floating viewport, so
    ''' the scale shown must follow the new current viewport.
    ''' </summary>
    Private Sub SysVarChanged(ByVal SysvarName As String, ByVal newVal As Object) Handles cev.SysVarChanged
        If SysvarName = "CVPORT" Then
            ChangeComboView()
        End If
    End Sub

    ''' <summary>
    ''' With an implied selection of 1 to 99 objects, the lock button is enabled if any selected
    ''' object is a viewport. The locked image is shown and the combo disabled if any of those
    ''' viewports is locked. For example, two selected viewports with one locked gives an enabled
    ''' button, the "lock" image and a disabled combo. A count of 0, or 100 or more, disables both
    ''' controls. With no selection at all, the state comes from the current viewport instead. CAD
    ''' runtime errors are swallowed, leaving the controls as they were.
    ''' </summary>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cev.SelectionChanged
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then
                Exit Sub
            End If

            Dim ed As Editor = doc.Editor
            Dim os As PromptSelectionResult = ed.SelectImplied()
            Dim sset As SelectionSet = Nothing
            sset = os.Value
            Dim ilock As Boolean = False
            Dim iva As Boolean = False

            Dim db As Database = doc.Database

            If Not sset Is Nothing Then

                If sset.Count > 0 And sset.Count < 100 Then
                    Try
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            Dim i As Integer
                            For i = 0 To sset.Count - 1
                                Dim oid As ObjectId = sset(i).ObjectId
                                Dim obj As Entity = DirectCast(tr.GetObject(oid, OpenMode.ForRead), Entity)

                                ' The class check comes before the cast, so non-viewport entities
                                ' in the selection are skipped rather than causing an invalid
                                ' cast.
                                If oid.ObjectClass.DxfName = "VIEWPORT" Then
                                    Dim VP As Viewport = DirectCast(obj, Viewport)
                                    iva = True
                                    If VP.Locked Then
                                        ilock = True
                                    End If
                                End If

                            Next
                            If iva Then
                                ToolStripButtonLa5.Enabled = True
                            Else
                                ToolStripButtonLa5.Enabled = False
                            End If
                            If ilock Then
                                ToolStripButtonLa5.Image = ImageListLock.Images(2)
                                ToolStripButtonLa5.Image.Tag = "lock"
                                ToolStripComboBoxMsst.Enabled = False
                            Else
                                ToolStripButtonLa5.Image = ImageListLock.Images(3)
                                ToolStripButtonLa5.Image.Tag = "unlock"
                                ToolStripComboBoxMsst.Enabled = True
                            End If

                            tr.Dispose()
                        End Using
                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    End Try

                Else
                    ToolStripButtonLa5.Enabled = False
                    ToolStripComboBoxMsst.Enabled = False
                End If
            Else
                ChangeComboView()
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reflects the current viewport in the controls, but only inside a layout (TILEMODE 0) with a
    ''' floating viewport current (CVPORT above 1, since 1 is the paper-space sheet itself).
    ''' Otherwise both controls are disabled. The viewport is only read, so the transaction is never
    ''' committed.
    ''' </summary>
    Private Sub ChangeComboView()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            Exit Sub
        End If

        Dim tilemode As Integer = CInt(Application.GetSystemVariable("TILEMODE"))
        Dim cvport As Integer = CInt(Application.GetSystemVariable("CVPORT"))

        Dim db As Database = doc.Database

        If tilemode = 0 And cvport > 1 Then
            ToolStripButtonLa5.Enabled = True
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim CPVID As ObjectId = doc.Editor.CurrentViewportObjectId
                Dim Vp As Viewport = DirectCast(tr.GetObject(CPVID, OpenMode.ForRead, False), Viewport)

                Dim fact As Double = Vp.CustomScale()

                ' GetScale turns the CustomScale factor into display text. It is assigned through
                ' Text, so a value not in the list still shows.
                ToolStripComboBoxMsst.Text = GetScale(fact)

                If Vp.Locked Then
                    ToolStripButtonLa5.Image = ImageListLock.Images(2)
                    ToolStripButtonLa5.Image.Tag = "lock"
                    ToolStripComboBoxMsst.Enabled = False
                Else
                    ToolStripButtonLa5.Image = ImageListLock.Images(3)
                    ToolStripButtonLa5.Image.Tag = "unlock"
                    ToolStripComboBoxMsst.Enabled = True
                End If

            End Using
        Else
            ToolStripComboBoxMsst.Enabled = False
            ToolStripButtonLa5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Last seen view centre and size. Starting from their default values (origin and 0), the first
    ''' pointer event with any real view triggers a refresh.
    ''' </summary>
    Private OldCenter As Point3d = Nothing
    Private OldSize As Double = Nothing

    'Handles ChangeView (Zoom, Pan...)
    Private Sub PointMonitorChanged(ByVal sender As Object, ByVal e As PointMonitorEventArgs) Handles cev.PointMonitorChanged
        ' Only tracked while the combo is enabled, i.e. while an unlocked viewport is current.
        ' Zoom and pan then refresh the combo only when VIEWCTR or VIEWSIZE actually differ from
        ' the cached pair.
        If ToolStripComboBoxMsst.Enabled = True Then
            Dim NewCent As Point3d = Application.GetSystemVariable("VIEWCTR")
            Dim NewSize As Double = Application.GetSystemVariable("VIEWSIZE")
            If NewCent <> OldCenter Or NewSize <> OldSize Then
                ChangeComboView()
                OldCenter = NewCent
                OldSize = NewSize
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo with 14 fixed entries, "1:1" through "1:100", and selects the first. The
    ''' Integer return value is never set.
    ''' </summary>
    Private Function FillComboScale() As Integer
        ToolStripComboBoxMsst.Items.Clear()
        Dim msst() As Integer = {1, 2, 3, 4, 5, 8, 10, 16, 20, 25, 30, 40, 50, 100}
        Dim i As Integer
        For i = 0 To msst.Length - 1
            Dim Stx As String = "1:" & msst(i).ToString
            ToolStripComboBoxMsst.Items.Add(New CmbItem(Stx, "", ""))
        Next
        If ToolStripComboBoxMsst.Items.Count > 0 Then
            ToolStripComboBoxMsst.SelectedIndex = 0
        End If
    End Function

    ''' <summary>
    ''' A single handler serves all four tool strips. The clicked button's Tag holds the command; an
    ''' empty Tag does nothing. Each "$" becomes a carriage return, so a Tag of "A$B" is sent as A,
    ''' Enter, B, and ThCommand appends one more Enter. The send runs on a new thread, so this click
    ''' handler returns before the command is issued.
    ''' </summary>
    Private Sub ToolStripCmd1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripPowertools.ItemClicked, ToolStripDimstyle.ItemClicked, ToolStripDimCmd.ItemClicked, ToolStripLayout.ItemClicked
        Try
            AcInit()
            AcadActivate()
            Dim cmd As String
            Dim Tbutton As System.Windows.Forms.ToolStripButton = CType(e.ClickedItem, ToolStripButton)
            cmd = Tbutton.Tag
            If Not cmd = "" Then
                cmd = Replace(cmd, "$", vbCr)
                Dim objThread As System.Threading.Thread = New System.Threading.Thread(AddressOf ThCommand)
                objThread.Start(cmd)
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Attaches to the running application via its COM ProgID and sends the command only when
    ''' CheckCommand returns "0". Any other result shows the busy message and drops the command.
    ''' </summary>
    Private Sub ThCommand(ByVal Cmd As String)
        Dim cadApp As ZWCAD.ZcadApplication
        cadApp = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        If CheckCommand() = "0" Then
            cadApp.ActiveDocument.SendCommand(Cmd & vbCr)
        Else
            MsgBox(txActiveCmd, vbSystemModal, txTitle)
        End If
    End Sub

    ''' <summary>
    ''' Enter applies a typed scale. The text must contain ":" (for example "1:15") or ChangeScale
    ''' ignores it.
    ''' </summary>
    Private Sub ToolStripComboBoxMsst_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxMsst.KeyUp
        If e.KeyCode = Keys.Enter Then
            ChangeScale()
        End If
    End Sub

    ''' <summary>
    ''' Picking a list entry applies it at once, except while IsStarting is true.
    ''' </summary>
    Private Sub ToolStripComboBoxMsst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBoxMsst.SelectedIndexChanged
        If Not IsStarting Then
            ChangeScale()
        End If
    End Sub

    ''' <summary>
    ''' Converts the combo text with GetFactor, then reads the current viewport's CustomScale to
    ''' compare against. With an implied selection, every selected viewport gets the new factor in
    ''' one transaction, even if it is unchanged. Without one, only the current floating viewport is
    ''' written, and only in a layout with CVPORT above 1. The document is locked before each write
    ''' because the call comes from the UI, not from a command.
    ''' </summary>
    Private Sub ChangeScale()
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then
                Exit Sub
            End If

            Dim tilemode As Integer = CInt(Application.GetSystemVariable("TILEMODE"))
            Dim cvport As Integer = CInt(Application.GetSystemVariable("CVPORT"))

            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Dim os As PromptSelectionResult = ed.SelectImplied()
            Dim sset As SelectionSet = Nothing

            sset = os.Value

            Dim Stx As String = ToolStripComboBoxMsst.Text
            If Stx.Contains(":") Then
                Dim fact As Double = GetFactor(Stx)
                Dim OrgScale As Double = 0.0
                Using Tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim CPVID As ObjectId = doc.Editor.CurrentViewportObjectId
                    ' Exit Sub inside the Using still disposes the read transaction. A null
                    ' current viewport id means there is nothing to compare with, so nothing is
                    ' changed.
                    If Not CPVID.IsNull Then
                        Dim Vp As Viewport = DirectCast(Tr.GetObject(CPVID, OpenMode.ForRead, False), Viewport)
                        OrgScale = Vp.CustomScale()
                    Else
                        Exit Sub
                    End If
                End Using

                ' Without an implied selection, the target is checked against the active viewport's
                ' CustomScale with a tolerance of 0.00001. For example, 0.02 and 0.020004 count as
                ' equal, and nothing is written.
                If sset Is Nothing AndAlso Abs(OrgScale - fact) < 0.00001 Then Exit Sub

                If Not sset Is Nothing Then


                    If sset.Count > 0 Then
                        Try

                            Using tr As Transaction = db.TransactionManager.StartTransaction()
                                Using doclock As DocumentLock = doc.LockDocument()
                                    Dim i As Integer
                                    For i = 0 To sset.Count - 1
                                        Dim oid As ObjectId = sset(i).ObjectId
                                        Dim obj As Entity = DirectCast(tr.GetObject(oid, OpenMode.ForRead), Entity)

                                        If oid.ObjectClass.DxfName = "VIEWPORT" Then
                                            Dim VP As Viewport = DirectCast(obj, Viewport)
                                            ' Opened for read first so non-viewports cost nothing.
                                            ' Only viewports are upgraded for writing.
                                            ' UpdateDisplay redraws each one with the new scale.
                                            VP.UpgradeOpen()
                                            VP.CustomScale = fact
                                            VP.UpdateDisplay()
                                            ' b_lay runs once per changed viewport, always with
                                            ' False and 0.0.
                                            b_lay(False, 0.0)
                                        End If

                                    Next

                                    ' One commit covers the whole loop. If any viewport throws,
                                    ' the catch shows the message and the transaction is disposed
                                    ' uncommitted, so no selected viewport keeps its new scale.
                                    tr.Commit()
                                End Using
                            End Using
                        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                            MsgBox("Error ChangeScale: " & ex.Message, vbSystemModal, Nothing)
                        End Try
                    End If
                Else
                    ' In model space or on the sheet itself there is no floating viewport to
                    ' scale, so the request is ignored silently.
                    If tilemode = 0 And cvport > 1 Then
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            Using doclock As DocumentLock = doc.LockDocument()
                                Dim CPVID As ObjectId = doc.Editor.CurrentViewportObjectId
                                Dim Vp As Viewport = DirectCast(tr.GetObject(CPVID, OpenMode.ForWrite, False), Viewport)
                                Vp.CustomScale = fact
                                Vp.UpdateDisplay()
                                b_lay(False, 0.0)
                                tr.Commit()
                            End Using
                        End Using
                    End If
                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Tag before the click decides the action. "unlock" switches the UI to "lock" and writes
    ''' Locked = True; "lock" switches back and writes False. The UI flips before any write. With an
    ''' implied selection, every selected viewport gets the value. Without one, only the current
    ''' floating viewport does, and only in a layout with CVPORT above 1. Elsewhere the icon toggles
    ''' but nothing is written.
    ''' </summary>
    Private Sub ToolStripButtonLa5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonLa5.Click
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then
                Exit Sub
            End If

            Dim tilemode As Integer = CInt(Application.GetSystemVariable("TILEMODE"))
            Dim cvport As Integer = CInt(Application.GetSystemVariable("CVPORT"))

            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Dim os As PromptSelectionResult = ed.SelectImplied()
            Dim sset As SelectionSet = Nothing

            sset = os.Value

            Dim dowork As Boolean = True

            If ToolStripButtonLa5.Image.Tag = "unlock" Then
                ToolStripButtonLa5.Image = ImageListLock.Images(2)
                ToolStripButtonLa5.Image.Tag = "lock"
                ToolStripComboBoxMsst.Enabled = False
            Else
                ToolStripButtonLa5.Image = ImageListLock.Images(3)
                ToolStripButtonLa5.Image.Tag = "unlock"
                ToolStripComboBoxMsst.Enabled = True
                dowork = False

            End If


            If Not sset Is Nothing Then
                If sset.Count > 0 Then

                    Try
                        Using tr As Transaction = db.TransactionManager.StartTransaction()
                            Using doclock As DocumentLock = doc.LockDocument()
                                Dim i As Integer
                                For i = 0 To sset.Count - 1
                                    Dim oid As ObjectId = sset(i).ObjectId
                                    Dim obj As Entity = DirectCast(tr.GetObject(oid, OpenMode.ForRead), Entity)

                                    If oid.ObjectClass.DxfName = "VIEWPORT" Then
                                        Dim VP As Viewport = DirectCast(obj, Viewport)
                                        VP.UpgradeOpen()
                                        VP.Locked = dowork
                                    End If

                                Next

                                tr.Commit()
                            End Using
                        End Using
                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                        ' On failure the controls are rebuilt from the real selection state before
                        ' rethrowing. The outer catch then reports the error.
                        SelectionChanged(Nothing, Nothing)
                        Throw
                    End Try
                End If
            Else
                If tilemode = 0 And cvport > 1 Then
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Using doclock As DocumentLock = doc.LockDocument()
                            Dim CPVID As ObjectId = doc.Editor.CurrentViewportObjectId
                            Dim Vp As Viewport = DirectCast(tr.GetObject(CPVID, OpenMode.ForWrite, False), Viewport)
                            Vp.Locked = dowork
                            tr.Commit()
                        End Using
                    End Using
                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' The text comes from Err, which Visual Basic fills from the exception just caught.
            MsgBox("Error BtLock: " & Err.Description, vbSystemModal, Nothing)
        End Try

    End Sub

    Private Sub ToolStripButtonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHelp.Click
        Help.ShowHelp(Me, hp.HelpNamespace, TableOfContents)
    End Sub

    ''' <summary>
    ''' KeepFocus is set to True while the list is open and reset on close, but only when
    ''' psPowertools.Dock is not 0.
    ''' </summary>
    Private Sub ToolStripComboBoxMsst_DropDown(sender As Object, e As System.EventArgs) Handles ToolStripComboBoxMsst.DropDown
        If Not psPowertools.Dock.Equals(0) Then psPowertools.KeepFocus = True
    End Sub

    Private Sub ToolStripComboBoxMsst_DropDownClosed(sender As Object, e As System.EventArgs) Handles ToolStripComboBoxMsst.DropDownClosed
        If Not psPowertools.Dock.Equals(0) Then psPowertools.KeepFocus = False
    End Sub

End Class
