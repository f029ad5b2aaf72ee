' A docked UserControl that hosts tool strips for dimension styles, dimension commands and layout
' tools, plus the scale combo ToolStripComboBoxMsst and the viewport lock button
' ToolStripButtonLa5. The events of cev (drawing, system variable, selection and pointer changes)
' keep the combo text, its enabled state and the lock button image in step with the selected
' viewports or the active floating viewport. Toolbar buttons send their Tag as command text on a
' separate thread. Entering a scale rescales viewports, and the lock button toggles
' Viewport.Locked. The lock state lives in the Tag of ToolStripButtonLa5's image ("lock" or
' "unlock"), which several handlers write and the click handler reads.
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Runtime

Public Class clsPowertools

    Inherits UserControl

    ''' <summary>
    ''' Raised from cev_DrawingChanged so the host can react to a document switch without
    ''' subscribing to cev itself.
    ''' </summary>
    Public Event DwgChanged()

    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever CADEvents instance is
    ''' assigned here; until it is assigned, none of the cev handlers run.
    ''' </summary>
    Public WithEvents cev As CADEvents

    ''' <summary>
    ''' The last VIEWCTR and VIEWSIZE seen by PointMonitorChanged. They start at the origin and 0,
    ''' so the first pointer event with a real view triggers a refresh.
    ''' </summary>
    Private OldCenter As Point3d = New Point3d()
    Private OldSize As Double = 0
    ''' <summary>
    ''' German captions for the two tool strip labels and the invalid-scale message box.
    ''' </summary>
    Private txStyles As String = "Bemaßungs-Stile"
    Private txCommands As String = "Bemaßungs-Befehle"
    Private txInvalidScale As String = "Ungültiger Massstab!"

    ''' <summary>
    ''' UserControl-Initialisierung
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub clsPowertools_Load(sender As Object, e As EventArgs) Handles Me.Load

        ToolStripLabel2.Text = txStyles
        ToolStripLabel3.Text = txCommands
        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Powertools")

        ' ToolStripButtonDims DimStyles laden
        ToolStripButtonDims1.Image = ImageListDimStyle.Images(0)
        ToolStripButtonDims2.Image = ImageListDimStyle.Images(1)
        ToolStripButtonDims3.Image = ImageListDimStyle.Images(2)
        ToolStripButtonDims4.Image = ImageListDimStyle.Images(3)
        ToolStripButtonDims5.Image = ImageListDimStyle.Images(4)
        ToolStripButtonDims6.Image = ImageListDimStyle.Images(5)
        ToolStripButtonDims7.Image = ImageListDimStyle.Images(6)
        ToolStripButtonDims8.Image = ImageListDimStyle.Images(7)

        ' ToolStripButtonDimCmd & Layout Dezimal laden
        Dim myImgLst As ImageList
        ' The command and layout icons come from one of two image lists chosen by xCAD. The index
        ' order below is not sequential, so both lists must keep the same layout.
        If xCAD = "acad" Then
            myImgLst = ImageListDimCmdAc
        Else
            myImgLst = ImageListDimCmdZc
        End If
        ToolStripButtonDimCmd1.Image = myImgLst.Images(7)
        ToolStripButtonDimCmd2.Image = myImgLst.Images(8)
        ToolStripButtonDimCmd3.Image = myImgLst.Images(6)
        ToolStripButtonDimCmd4.Image = myImgLst.Images(5)
        ToolStripButtonDimCmd5.Image = myImgLst.Images(4)
        ToolStripButtonDimCmd6.Image = myImgLst.Images(3)
        ToolStripButtonDimCmd7.Image = myImgLst.Images(2)
        ToolStripButtonDimCmd8.Image = myImgLst.Images(10)
        ToolStripButtonDimCmd9.Image = myImgLst.Images(9)
        ToolStripButtonDimCmd10.Image = myImgLst.Images(1)
        ToolStripButtonDimCmd11.Image = myImgLst.Images(0)
        ToolStripButtonLa1.Image = myImgLst.Images(14)
        ToolStripButtonLa2.Image = myImgLst.Images(12)
        ToolStripButtonLa3.Image = myImgLst.Images(11)
        ToolStripButtonLa4.Image = myImgLst.Images(13)

        ' The lock button starts in the unlocked state. Index 3 is the unlocked icon and index 2
        ' the locked one throughout this class.
        ToolStripButtonLa5.Image = ImageListLock.Images(3)
        ' The state is stored on the Image, not the button, so it must be set again after every
        ' image assignment, as every handler below does.
        ToolStripButtonLa5.Image.Tag = "unlock"

        FillComboScale()

    End Sub

    ''' <summary>
    ''' Weiterleitung des Events an CalneRex
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs) Handles cev.DrawingChanged

        ' The event arguments are dropped; listeners only learn that the drawing changed.
        RaiseEvent DwgChanged()

    End Sub

    ''' <summary>
    ''' Layoutkombibox und Sperrbutton verwalten
    ''' </summary>
    ''' <param name="SysvarName"></param>
    ''' <param name="newVal"></param>
    ''' <remarks></remarks>
    Private Sub SysVarChanged(ByVal SysvarName As String, ByVal newVal As Object) Handles cev.SysVarChanged

        ' CVPORT changes when another viewport becomes current, so the combo and lock button are
        ' refreshed for it.
        If SysvarName = "CVPORT" Then

            ChangeComboView()

        End If

    End Sub

    ''' <summary>
    ''' Aktives Ansichtsfenster, Layoutkombibox und Sperrbutton verwalten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cev.SelectionChanged

        Dim objID As ObjectId
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            ' SelectImplied returns the pickfirst set. Its Value is Nothing when nothing is
            ' selected, which sends control to ChangeComboView at the end.
            Dim sel As PromptSelectionResult = ed.SelectImplied
            Dim selskip As SelectionSet = Nothing
            selskip = sel.Value

            ' auto becomes True if any selected viewport is locked, and vpfound if any selected
            ' object is a viewport at all.
            Dim auto As Boolean = False

            Dim vpfound As Boolean = False

            If Not selskip Is Nothing Then
                ' Only selections of 1 to 99 objects are inspected. A selection of 0 or of 100 or
                ' more disables both the lock button and the scale combo.
                If selskip.Count > 0 And selskip.Count < 100 Then
                    Try
                        Using trans2 As Transaction = db.TransactionManager.StartTransaction()
                            Dim i As Integer
                            For i = 0 To selskip.Count - 1
                                ' The element is read late-bound to reach its ObjectId.
                                ' ElementAtOrDefault walks the set from the start on every pass.
                                objID = selskip.Cast(Of Object).ElementAtOrDefault(i).ObjectId
                                Dim ent As Entity = CType(trans2.GetObject(objID, OpenMode.ForRead), Entity)

                                ' The DXF class name is checked before the cast, so non-viewport
                                ' entities are only read and skipped.
                                If objID.ObjectClass.DxfName = "VIEWPORT" Then
                                    Dim vp As Viewport = CType(ent, Viewport)
                                    vpfound = True

                                    If vp.Locked Then
                                        auto = True
                                    End If
                                End If
                            Next

                            ' The lock button is only usable when the selection contains at least
                            ' one viewport.
                            If vpfound Then
                                ToolStripButtonLa5.Enabled = True
                            Else
                                ToolStripButtonLa5.Enabled = False
                            End If

                            ' One locked viewport is enough to show the locked icon and block
                            ' scale edits for the whole selection.
                            If auto Then
                                ToolStripButtonLa5.Image = ImageListLock.Images(2)
                                ToolStripButtonLa5.Image.Tag = "lock"
                                ToolStripComboBoxMsst.Enabled = False
                            Else
                                ToolStripButtonLa5.Image = ImageListLock.Images(3)
                                ToolStripButtonLa5.Image.Tag = "unlock"
                                ToolStripComboBoxMsst.Enabled = True
                            End If

                            trans2.Dispose()
                        End Using
                    Catch ex As GrxCAD.Runtime.Exception

                    End Try

                Else
                    ToolStripButtonLa5.Enabled = False
                    ToolStripComboBoxMsst.Enabled = False
                End If
            Else
                ChangeComboView()
            End If

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Layoutkombibox und Sperrbutton verwalten 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeComboView()

        ' Shows the scale and lock state of the current floating viewport, or disables both
        ' controls when there is none.
        Dim i As Integer
        Dim scale As Double
        Dim tilemode As Integer
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        tilemode = CType(Application.GetSystemVariable("TILEMODE"), Integer)
        i = CType(Application.GetSystemVariable("CVPORT"), Integer)
        Dim db As Database = doc.Database

        ' TILEMODE 0 means a paper space layout is active. CVPORT above 1 means a floating
        ' viewport inside it is current, since 1 is the paper space viewport itself.
        If tilemode = 0 And i > 1 Then
            ToolStripButtonLa5.Enabled = True
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim vp As Viewport
                Dim acId As ObjectId
                acId = doc.Editor.CurrentViewportObjectId

                ' The third argument False means erased objects are not opened.
                vp = CType(trans.GetObject(acId, OpenMode.ForRead, False), Viewport)
                scale = vp.CustomScale
                ' GetScale turns the viewport's CustomScale into the text shown in the combo.
                ToolStripComboBoxMsst.Text = GetScale(scale)

                If vp.Locked Then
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
            ' In model space, or with the layout sheet itself active, there is no viewport scale
            ' to show or lock.
            ToolStripComboBoxMsst.Enabled = False
            ToolStripButtonLa5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Layoutkombibox verwalten 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PointMonitorChanged(sender As Object, e As PointMonitorEventArgs) Handles cev.PointMonitorChanged

        ' Runs on every pointer move, so work is skipped while the combo is disabled and unless
        ' the view moved or zoomed.
        If ToolStripComboBoxMsst.Enabled Then
            Dim newCenter As Point3d = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
            Dim newSize As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))

            ' A pan changes VIEWCTR and a zoom changes VIEWSIZE. Either one changes the viewport
            ' scale shown, so the combo is recomputed and the new values are cached.
            If newCenter <> OldCenter Or Not newSize = OldSize Then
                ChangeComboView()
                OldCenter = newCenter
                OldSize = newSize
            End If
        End If

    End Sub

    ''' <summary>
    ''' ComboBoxMsst mit Zoomfaktoren füllen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FillComboScale() As Integer

        Dim i As Integer
        Dim strScale As String
        ToolStripComboBoxMsst.Items.Clear()
        ' This builds 14 entries from "1:1" to "1:100". The user may still type other values,
        ' which ValidateScale checks in ChangeScale.
        Dim intScales() As Integer = {1, 2, 3, 4, 5, 8, 10, 16, 20, 25, 30, 40, 50, 100}
        For i = 0 To intScales.Length - 1
            strScale = "1:" & intScales(i).ToString
            ToolStripComboBoxMsst.Items.Add(New CmbItem(strScale, "", ""))
        Next
        ' Setting SelectedIndex raises SelectedIndexChanged; that handler only calls ChangeScale
        ' when IsStarting is False.
        If ToolStripComboBoxMsst.Items.Count > 0 Then ToolStripComboBoxMsst.SelectedIndex = 0

    End Function

    ''' <summary>
    ''' ToolStripCommandlines starten
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripCmd1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripPowertools.ItemClicked, ToolStripDimCmd.ItemClicked, ToolStripDimstyle.ItemClicked, ToolStripLayout.ItemClicked

        ' The exact type name is compared, so labels, combo boxes and classes derived from
        ' ToolStripButton are ignored.
        If e.ClickedItem.GetType().Name = "ToolStripButton" Then

            Try
                AcInit()
                AcadActivate()

                Dim myButton As ToolStripButton = CType(e.ClickedItem, ToolStripButton)
                Dim myCmd As String = CStr(myButton.Tag)

                ' An empty Tag means the button has no command.
                If Not myCmd = "" Then
                    ' Trennzeichen $ = Chr(13)
                    myCmd = Replace(myCmd, "$", vbCr)
                    Dim doAsync As System.Threading.Thread
                    ' The command is sent from a new thread, so the click handler returns before
                    ' any text is sent. ThCommand receives the string through the thread's start
                    ' parameter.
                    doAsync = New System.Threading.Thread(AddressOf ThCommand)
                    doAsync.Start(myCmd)
                End If

            Catch ex As GrxCAD.Runtime.Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Befehl ausführen
    ''' </summary>
    ''' <param name="Cmd"></param>
    ''' <remarks></remarks>
    Private Sub ThCommand(ByVal Cmd As String)

        ' SendEscape is called first. The command text then gets one more carriage return, so
        ' "A$B" ends with "B" and a carriage return.
        SendEscape()
        SendCommandCom(Cmd & vbCr)

    End Sub

    ''' <summary>
    ''' Tastatur im Layout benutzen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>KeyUp läuft durch</remarks>
    Private Sub ToolStripComboBoxMsst_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBoxMsst.KeyUp

        ' Enter applies a typed scale. Picking an item from the list goes through
        ' SelectedIndexChanged instead.
        If e.KeyCode = Keys.Enter Then
            ChangeScale()
        End If

    End Sub

    ''' <summary>
    ''' SelectedIndexChanged Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripComboBoxMsst_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ToolStripComboBoxMsst.SelectedIndexChanged

        If Not IsStarting Then
            ChangeScale()
        End If

    End Sub


    ''' <summary>
    ''' Ansichtsfensterskalierung ändern
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeScale()

        ' Applies the combo text as CustomScale. It targets the pickfirst viewports when there are
        ' any, otherwise the current floating viewport.
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub
            Dim tilemode, cvport As Integer
            tilemode = CType(Application.GetSystemVariable("TILEMODE"), Integer)
            cvport = CType(Application.GetSystemVariable("CVPORT"), Integer)
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database

            Dim sel As SelectionSet = PickfirstGstarCAD()
            Dim strScale As String
            strScale = ToolStripComboBoxMsst.Text
            ' Validate Scale
            If ValidateScale(strScale) Then

                ' viewScale stays 0 outside a floating viewport. The early exit below then only
                ' fires when factor is within 0.00001 of zero.
                Dim factor As Double = GetFactor(strScale)
                Dim viewScale As Double = 0
                If tilemode = 0 And cvport > 1 Then
                    Using txl As Transaction = db.TransactionManager.StartTransaction()
                        Dim m_Id As ObjectId = doc.Editor.CurrentViewportObjectId
                        If Not m_Id.IsNull Then
                            Dim v As Viewport = CType(txl.GetObject(m_Id, OpenMode.ForRead, False), Viewport)
                            viewScale = v.CustomScale
                        Else
                            Exit Sub
                        End If
                    End Using
                End If

                ' Exits when the current viewport already has this scale, so re-entering the shown
                ' value writes nothing.
                If Math.Abs(viewScale - factor) < 0.00001 Then
                    Exit Sub
                End If
                If xCAD = "acad" Then
                    AddScaleToList(strScale)
                End If

                ' A non-empty pickfirst set takes priority over the current viewport. A set that
                ' is present but empty changes nothing.
                If Not sel Is Nothing Then
                    If sel.Count > 0 Then

                        Try
                            Using trans As Transaction = db.TransactionManager.StartTransaction()
                                ' The document is locked because the database is changed from a
                                ' control event, not from a command.
                                Using doclock As DocumentLock = doc.LockDocument
                                    Dim i As Integer
                                    For i = 0 To sel.Count - 1
                                        Dim selId As ObjectId = CType(sel.Cast(Of Object).ElementAtOrDefault(i).ObjectId, ObjectId)
                                        Dim ent As Entity = CType(trans.GetObject(selId, OpenMode.ForRead), Entity)

                                        ' Only viewports are rescaled, and each one also sets
                                        ' CANNOSCALE to the entered text. Other selected entities
                                        ' are left as they are.
                                        If selId.ObjectClass.DxfName = "VIEWPORT" Then
                                            Dim vp As Viewport = CType(ent, Viewport)
                                            vp.UpgradeOpen()
                                            vp.CustomScale = factor
                                            SetVariable("CANNOSCALE", strScale)
                                            vp.UpdateDisplay()
                                            b_lay(False, 0)
                                        End If
                                    Next
                                End Using
                                trans.Commit()
                            End Using
                        Catch ex As GrxCAD.Runtime.Exception
                            MsgBox("Error ChangeScale: " & ex.Message, MsgBoxStyle.SystemModal)
                        End Try
                    End If
                Else

                    ' With no selection, the scale is applied only when a floating viewport is
                    ' current.
                    If tilemode = 0 And cvport > 1 Then
                        Using trans As Transaction = db.TransactionManager.StartTransaction()
                            Using doclock As DocumentLock = doc.LockDocument
                                Dim m_Id As ObjectId = doc.Editor.CurrentViewportObjectId
                                Dim v As Viewport = CType(trans.GetObject(m_Id, OpenMode.ForWrite, False), Viewport)
                                v.CustomScale = factor
                                SetVariable("CANNOSCALE", strScale)
                                v.UpdateDisplay()
                                b_lay(False, 0)
                            End Using
                            trans.Commit()
                        End Using
                    End If
                End If
            Else
                ' Any text that ValidateScale rejects ends here, whatever the space or selection.
                MsgBox(txInvalidScale, MsgBoxStyle.SystemModal)
            End If

        Catch ex As GrxCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ansichtsfenster sperren
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonLa5_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonLa5.Click

        Dim objID As ObjectId = Nothing
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub
            Dim tilemode, cvport As Integer
            tilemode = CType(Application.GetSystemVariable("TILEMODE"), Integer)
            cvport = CType(Application.GetSystemVariable("CVPORT"), Integer)
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database
            Dim eres As PromptSelectionResult = ed.SelectImplied
            Dim sel As SelectionSet = Nothing
            sel = eres.Value
            ' The new lock value is the opposite of the icon's Tag: "unlock" means lock now, and
            ' anything else means unlock.
            Dim lockedvalue As Boolean = True
            If ToolStripButtonLa5.Image.Tag = "unlock" Then
                ' Set to locked
                ToolStripButtonLa5.Image = ImageListLock.Images(2)
                ToolStripButtonLa5.Image.Tag = "lock"
                ToolStripComboBoxMsst.Enabled = False
            Else
                ' Set to unlocked
                ToolStripButtonLa5.Image = ImageListLock.Images(3)
                ToolStripButtonLa5.Image.Tag = "unlock"
                ToolStripComboBoxMsst.Enabled = True
                lockedvalue = False
            End If

            ' As in ChangeScale, the pickfirst viewports are changed when there are any, otherwise
            ' the current floating viewport.
            If Not sel Is Nothing Then
                If sel.Count > 0 Then

                    Try
                        Using trans As Transaction = db.TransactionManager.StartTransaction()
                            Using doclock As DocumentLock = doc.LockDocument
                                Dim i As Integer
                                For i = 0 To sel.Count - 1
                                    objID = CType(sel.Cast(Of Object).ElementAtOrDefault(i).ObjectId, ObjectId)
                                    Dim ent As Entity = CType(trans.GetObject(objID, OpenMode.ForRead), Entity)

                                    If objID.ObjectClass.DxfName = "VIEWPORT" Then
                                        Dim vp As Viewport = CType(ent, Viewport)
                                        vp.UpgradeOpen()

                                        vp.Locked = lockedvalue
                                    End If
                                Next
                            End Using
                            trans.Commit()
                        End Using
                    Catch ex As GrxCAD.Runtime.Exception
                        ' On failure the icon, Tag and combo state are flipped back so the button
                        ' again shows the state before the click.
                        If lockedvalue Then
                            ToolStripButtonLa5.Image = ImageListLock.Images(3)
                            ToolStripButtonLa5.Image.Tag = "unlock"
                            ToolStripComboBoxMsst.Enabled = True
                        Else
                            ToolStripButtonLa5.Image = ImageListLock.Images(2)
                            ToolStripButtonLa5.Image.Tag = "lock"
                            ToolStripComboBoxMsst.Enabled = False
                        End If
                        MsgBox("Error BtLock: " & ex.Message, MsgBoxStyle.SystemModal)
                    End Try
                End If
            Else

                ' Only a current floating viewport in a paper space layout can be locked when
                ' nothing is selected.
                If Not tilemode = 0 Or cvport < 2 Then
                    Exit Sub
                End If

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Using doclock As DocumentLock = doc.LockDocument
                        Dim m_Id As ObjectId = doc.Editor.CurrentViewportObjectId
                        Dim v As Viewport = CType(trans.GetObject(m_Id, OpenMode.ForWrite, False), Viewport)
                        v.Locked = lockedvalue
                        trans.Commit()
                    End Using
                End Using
            End If
        Catch ex As GrxCAD.Runtime.Exception

            MsgBox("Error BtLock: " & Err.Description, MsgBoxStyle.SystemModal)

        End Try

    End Sub

    ''' <summary>
    ''' Hilfe-Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonHelp_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonHelp.Click

        Help.ShowHelp(Me, hp.HelpNamespace, HelpNavigator.TableOfContents)

    End Sub

    ''' <summary>
    ''' Fokussteuerung beim öffnen der DropDown-Box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripComboBoxMsst_DropDown(sender As Object, e As System.EventArgs) Handles ToolStripComboBoxMsst.DropDown
        ' While the palette is docked, KeepFocus stays on only as long as the list is open, so the
        ' dropdown is not closed by focus moving back to the drawing.
        If Not psPowertools.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psPowertools.KeepFocus = True
        End If
    End Sub

    ''' <summary>
    ''' Fokussteuerung beim schliessen der DropDown-Box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripComboBoxMsst_DropDownClosed(sender As Object, e As System.EventArgs) Handles ToolStripComboBoxMsst.DropDownClosed
        ' Releases the focus hold taken in the DropDown handler once the list closes.
        If Not psPowertools.Dock.Equals(GrxCAD.Windows.DockSides.None) Then
            psPowertools.KeepFocus = False
        End If
    End Sub

End Class
