' Builds a run of paper-space viewports from rectangular windows the user picks in model space.
' Each picked window is normalized, turned into a named view and mapped to a rectangle on the
' layout at the chosen scale. Rectangles are placed in a row or column from a start point, and the
' form's checkboxes add outlines, cut lines, locking and layer thawing. Loading reads saved
' settings and starts a timer that polls the active drawing and refills the layout and scale
' lists. ButtonOk_Click collects the windows and DrawSection then creates the viewports through
' COM commands. Fac, MyDoc and the COM handles set by AcInit are shared between these steps.
Imports GrxCAD.Geometry
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Runtime
Imports GrxCAD.ApplicationServices
Imports System.Math
Imports System.Globalization

''' <summary>
''' A form that keeps its settings in control values, reads them on load and saves them when a run
''' starts.
''' </summary>
Public Class clsAutoViewport

    Public RestoreMe As Boolean = False
    Private MyDoc As Document
    ''' <summary>
    ''' Decides the default distances and start point that GetSettings writes into empty boxes; it
    ''' starts out True.
    ''' </summary>
    Private Metric As Boolean = True
    Private tt1 As New ToolTip

    Private LastSection As Object

    Public Event DwgChanged()

    ''' <summary>
    ''' Declared WithEvents so Timer1_Elapsed can handle its Tick.
    ''' </summary>
    Private WithEvents Timer1 As Timer
    ''' <summary>
    ''' Path of the drawing the combos were last filled for, compared case-insensitively to detect a
    ''' switch of drawing.
    ''' </summary>
    Private MyDocFullName As String = ""
    ''' <summary>
    ''' Factor from paper units to model units, taken from GetFactor for the chosen scale;
    ''' ButtonOk_Click and DrawViewportCom overwrite it before each use.
    ''' </summary>
    Private Fac As Double = 0.5
    ''' <summary>
    ''' Raises DrawingChanged; ButtonOk_Click removes its document handlers while windows are being
    ''' picked and adds them back in its Finally block.
    ''' </summary>
    Public WithEvents cev As CADEvents
    ''' <summary>
    ''' Prompt texts passed to the point and corner picks.
    ''' </summary>
    Dim txSelectPoint As String = "Punkt wählen:"
    Dim txCornerDownLeft As String = "Ecke unten links:"
    Dim txConerUpRight As String = "Ecke oben rechts:"
    Dim txFirstWindows As String = "Erstes Fenster"
    Dim txMoreWindows As String = "Weiteres Fenster"
    Dim txPointonLayout As String = "Startpunkt auf Layout wählen (unten links)"
    Dim txMoveFrom As String = "Verschieben von Punkt:"
    Dim txMoveTo As String = "Verschieben nach:"
    Dim txRefresh As String = "Aktualisieren"
    Dim txInvalid As String = "Ungültiger Punkt"

    'Translation
    Public txTitle As String = "CALDATEC - Auto-Mansfen"
    ''' <summary>
    ''' Shown when ValidateScale rejects the scale text before anything is changed.
    ''' </summary>
    Public txInvalidScale As String = "Ungültiger Massstab!"

    ''' <summary>
    ''' ButtonOk stays disabled until ReloadCombo has run at least once, so a run cannot start with
    ''' empty lists.
    ''' </summary>
    Private Sub frmAutoViewport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Timer1 = New Timer

        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Auto-Mansfen")

        ButtonOk.Enabled = False
        ToolStrip1.Visible = False
        ' A GrxCAD failure while reading settings is swallowed, so the timer below still starts.
        Try
            GetSettings()
            tt1.SetToolTip(Button1, txPointonLayout)
            tt1.SetToolTip(Button3, txRefresh)

            ToolStripButtonMove.Visible = False
            ToolStripButtonUndo.Visible = False
        Catch ex As GrxCAD.Runtime.Exception
        End Try
        ' Polls every three seconds until the first drawing is seen.
        Timer1.Interval = 3000
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Tick runs on the UI thread. It reloads when the active path differs from MyDocFullName,
    ''' ignoring case, or when the layout list is still empty; for example, going from a.dwg to
    ''' A.DWG does not count as a change.
    ''' </summary>
    Private Sub Timer1_Elapsed( _
                   ByVal sender As Object, _
                      ByVal e As System.EventArgs) Handles Timer1.Tick

        Debug.Print("clsAutoViewport: Timer running")
        Try
            Dim NewDocFullName As String = GetCurrentDrawingFullname()
            Dim CountItems As Integer = ComboBoxLayout.Items.Count
            ' "Or" evaluates both sides, so the item count is read on every tick.
            If NewDocFullName.ToLower <> MyDocFullName.ToLower Or CountItems = 0 Then
                MyDocFullName = NewDocFullName
                If MyDocFullName <> "" Then

                    ' MAXACTVP is only shown for information; it is skipped when the variable
                    ' returns Nothing.
                    Dim myMaxActv As Object = Application.GetSystemVariable("MAXACTVP")
                    If Not myMaxActv Is Nothing Then
                        TextBoxMaxActv.Text = myMaxActv.ToString
                    End If

                    If MyDocFullName = "" Then
                        MyDocFullName = GetCurrentDrawingFullname()

                    End If
                    ' The timer stops before the reload, so after the first drawing is found only
                    ' DrawingChanged refreshes the lists; while the path stays empty the timer
                    ' keeps polling.
                    Timer1.Stop()
                    ReloadCombo()
                End If
            End If
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Listeners of DwgChanged are always notified, but the lists are rebuilt only while the form
    ''' is enabled; ButtonOk_Click disables the form, so no reload happens during a run.
    ''' </summary>
    Private Sub DrawingChanged(ByVal sender As Object, ByVal e As GrxCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        If Me.Enabled Then
            ReloadCombo()
        End If
    End Sub

    ''' <summary>
    ''' The scale list is filled before the layout list, and each selection is set straight after
    ''' its fill. The Finally block re-enables ButtonOk even when there is no active document or a
    ''' GrxCAD error occurs.
    ''' </summary>
    Sub ReloadCombo()
        Try
            MyDoc = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ButtonOk.Enabled = False
            If Not MyDoc Is Nothing Then

                Dim myScale As Integer = FillComboScale(MyDoc)
                SetComboScale(myScale)

                Dim MyI As Integer = FillComboLayouts(MyDoc)
                SetCombo(MyI)

            End If
        Catch ex As GrxCAD.Runtime.Exception
        Finally
            ButtonOk.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' ProgName is the key ReadControls uses for stored values, and SaveSettings uses the same key.
    ''' Defaults are written only into boxes left empty: imperial gives distance 0.12, depth 2 and
    ''' start 1,1, while metric gives 3, 50 and 25,25.
    ''' </summary>
    Private Sub GetSettings()
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each ctl As Control In Me.Controls   'Loops to all ctrls on the form and places MyValue in Text
            ReadControls(ctl, 0)
        Next ctl

        ' MEASUREMENT 0 means imperial units.
        If Application.GetSystemVariable("MEASUREMENT") = 0 Then Metric = False
        If TextBoxDist.Text = "" Then
            If Not Metric Then
                Dim myDist As Double = 0.12
                TextBoxDist.Text = myDist.ToString
            Else
                Dim myDist As Double = 3
                TextBoxDist.Text = myDist.ToString
            End If
        End If
        If TextBoxDeep.Text = "" Then
            If Not Metric Then
                Dim myDeep As Double = 2
                TextBoxDeep.Text = myDeep.ToString
            Else
                Dim myDeep As Double = 50
                TextBoxDeep.Text = myDeep.ToString
            End If
        End If
        If TextBox1.Text = "" Then
            If Not Metric Then
                TextBox1.Text = "1"
            Else
                TextBox1.Text = "25"
            End If
        End If
        If TextBox2.Text = "" Then
            If Not Metric Then
                TextBox2.Text = "1"
            Else
                TextBox2.Text = "25"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same ProgName key as GetSettings, so the values written here are the ones read on
    ''' the next load.
    ''' </summary>
    Private Sub SaveSettings()
        ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each ctl As Control In Me.Controls
            SaveControls(ctl, 0)
        Next ctl
        SaveTextBoxValues(Me)
    End Sub

    ''' <summary>
    ''' Lets SetCombo be called from any thread; Invoke runs it on the form's thread before the
    ''' index is set.
    ''' </summary>
    Private Delegate Sub DelgSetCombo(ByVal I As Integer)
    Private Sub SetCombo(ByVal I As Integer)
        If InvokeRequired Then
            Dim d As New DelgSetCombo(AddressOf SetCombo)
            Invoke(d, New Object() {I})
        Else
            ComboBoxLayout.SelectedIndex = I
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling as SetCombo, for the scale list.
    ''' </summary>
    Private Delegate Sub DelgSetComboScale(ByVal I As Integer)
    Private Sub SetComboScale(ByVal I As Integer)
        If InvokeRequired Then
            Dim d As New DelgSetComboScale(AddressOf SetComboScale)
            Invoke(d, New Object() {I})
        Else
            ComboBoxMst.SelectedIndex = I
        End If
    End Sub

    Private Delegate Function DelgFillCombo(ByVal xDoc As Document) As Integer
    Private Function FillComboLayouts(ByVal xDoc As Document) As Integer
        If InvokeRequired Then
            Dim d As New DelgFillCombo(AddressOf FillComboLayouts)
            Return Invoke(d, New Object() {xDoc})
        Else
            FillComboLayouts = 0
            ComboBoxLayout.Items.Clear()
            Dim db As Database = xDoc.Database
            ' LayoutManager.Current gives the current layout of the active document, not
            ' necessarily of xDoc.
            Dim lm As LayoutManager = LayoutManager.Current
            ' The transaction is only read from and is disposed without Commit.
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim currentLayout As String = lm.CurrentLayout

                Dim myLayouts As DBDictionary = CType(myT.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), GrxCAD.DatabaseServices.DBDictionary)
                'Cycle the Layouts and pick names
                Dim I As Integer = 0
                For Each entry As DBDictionaryEntry In myLayouts
                    Dim myLyName As String = entry.Key
                    If myLyName <> "Model" Then
                        ComboBoxLayout.Items.Add(myLyName)
                        If currentLayout.ToLower = myLyName.ToLower Then
                            FillComboLayouts = I
                        End If
                        I += 1
                    End If
                Next
            End Using
        End If
    End Function

    Private Delegate Function DelgFillScale(ByVal xDoc As Document) As Integer
    ''' <summary>
    ''' Fills a fixed list of scales from "1:1" to "1:100" and returns the index whose text exactly
    ''' equals CANNOSCALE, or 0 when none does. For example, CANNOSCALE "1:50" gives index 12.
    ''' </summary>
    Private Function FillComboScale(ByVal xDoc As Document) As Integer
        If InvokeRequired Then
            Dim d As New DelgFillScale(AddressOf FillComboScale)
            Return Invoke(d, New Object() {xDoc})
        Else
            ComboBoxMst.Items.Clear()
            FillComboScale = 0
            Dim MyScales() As Integer = New Integer() {1, 2, 3, 4, 5, 8, 10, 16, 20, 25, 30, 40, 50, 100}
            For msc As Integer = 0 To MyScales.Length - 1
                Dim txMsc As String = "1:" & MyScales(msc).ToString
                ComboBoxMst.Items.Add(New CmbItem(txMsc, "", ""))
                ' The system variable is queried once for each entry; a GrxCAD failure leaves the
                ' result at its current value.
                Try
                    Dim curDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                    If Not curDoc Is Nothing Then
                        If txMsc = GrxCAD.ApplicationServices.Application.GetSystemVariable("CANNOSCALE") Then
                            FillComboScale = msc
                        End If
                    End If
                Catch ex As GrxCAD.Runtime.Exception
                End Try
            Next

        End If
    End Function

    Private Sub ButtonEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Makes the chosen layout current so the pick is in its paper space, then writes the point,
    ''' rounded to two decimals, into the start X/Y boxes. If the pick is cancelled, the boxes keep
    ''' their values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Startpunkt auswählen
        AcInit()
        SetActiveLayout(ComboBoxLayout.Text)
        Dim myPtFrom() As Double = GetPt(txSelectPoint)
        If Not myPtFrom Is Nothing Then
            TextBox1.Text = Math.Round(myPtFrom(0), 2).ToString
            TextBox2.Text = Math.Round(myPtFrom(1), 2).ToString
        End If
    End Sub

    ''' <summary>
    ''' Main run. It validates the scale, collects windows in a loop until the user stops picking,
    ''' then hands the paper rectangles and view ids to DrawSection.
    ''' </summary>
    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles ButtonOk.Click
        'Alle Fenster auf Layout erstellen und Schnitt verzeichnen

        Dim PtFrom As Point3d = New Point3d

        Dim LCS As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Try
            Dim MyScale As String = ComboBoxMst.Text
            ' Checked before the form is disabled or handlers are stopped, so an early exit here
            ' leaves nothing to restore.
            If Not ValidateScale(MyScale) Then
                MsgBox(txInvalidScale, MsgBoxStyle.SystemModal)
                Exit Sub
            End If
            ' Disabling the form also blocks the reload in DrawingChanged.
            Enabled = False
            AcInit()

            SaveSettings()
            ' SendEscape runs before the TILEMODE switch and the first pick.
            SendEscape()
            Dim CutHorz As Boolean = False
            Dim Square As Boolean = False
            If RadioButton1.Checked Then CutHorz = True
            If CheckBox2.Checked Then Square = True
            ' TILEMODE 0 means a layout is active; setting it to 1 puts the picks into model space
            ' coordinates.
            Dim myTilemode As Integer = Application.GetSystemVariable("TILEMODE")
            If myTilemode = 0 Then
                SetVariable("TILEMODE", "1")
            End If

            'Anfangswerte einsetzen
            Dim AllOk As Boolean = True
            Dim windowCount As Integer = 0
            Dim myDocs As New ArrayList(1)
            Dim myDocsView As New ArrayList(1)
            ' Bounds of the first window: LeftUp/RightDown hold its paper rectangle and
            ' LeftDown/RightUp hold its model extent. Later windows are aligned to these.
            Dim LeftUp_X As Double = 0
            Dim LeftUp_Y As Double = 0
            Dim RightDown_X As Double = 0
            Dim RightDown_Y As Double = 0
            Dim LeftDown_X As Double = 0
            Dim LeftDown_Y As Double = 0
            Dim RightUp_X As Double = 0
            Dim RightUp_Y As Double = 0

            ' Start point of the first rectangle on the layout; text that is not numeric becomes
            ' 0.
            Dim OdPt() As Double = {0, 0}

            Dim StrX As String = TextBox1.Text
            StrX = StrX.Replace(".", LCS)
            If IsNumeric(StrX) Then OdPt(0) = Math.Round(Convert.ToDouble(StrX), 2) Else OdPt(0) = 0
            Dim StrY As String = TextBox2.Text
            StrY = StrY.Replace(".", LCS)
            If IsNumeric(StrY) Then OdPt(1) = Math.Round(Convert.ToDouble(StrY), 2) Else OdPt(1) = 0

            Dim LuX As Double = 0
            Dim LuY As Double = 0

            Dim Delta As Double = 0

            ' With CheckBox5 the outlines are notched polygons, and Delta is forced to 0 so
            ' neighbouring rectangles touch.
            If CheckBox5.Checked Then
                Delta = 0
            Else
                Dim StrDelta As String = TextBoxDist.Text
                StrDelta = StrDelta.Replace(".", LCS)
                If IsNumeric(StrDelta) Then Delta = Math.Round(Convert.ToDouble(StrDelta), 2) Else Delta = 0

            End If
            'get the Layout
            Dim thisLayout As Layout = GetCurrentLayout()

            AcadActivate()

            ' GetFactor turns the scale text into the factor used to size paper rectangles; with a
            ' factor of 0.02, a window 1000 units wide becomes 20 units on paper.
            Fac = GetFactor(MyScale)

            'Events stoppen, um Rekursionen zu vermeiden
            cev.StopDocumentHandlers()

            ' The loop ends on the first cancelled pick, a missing corner or a GrxCAD exception.
            ' windowCount is also increased on that last pass, so it is above zero after any run,
            ' and DrawSection itself returns when no view was stored.
            Do
                Try
                    Dim txPt As String = ""
                    If windowCount = 0 Then
                        txPt = txFirstWindows
                    Else
                        txPt = txMoreWindows
                    End If
                    ' PtFrom keeps its default value, which GetPt treats as no base point.
                    Dim myPt1() As Double = GetPt(txPt & " " & txCornerDownLeft, PtFrom)
                    If Not myPt1 Is Nothing Then
                        Dim CornerDownLeft As Point3d = ConvertDoubleToPoint3D(myPt1)

                        Dim myPoint2() As Double = GetCorner(txConerUpRight, CornerDownLeft)
                        If myPoint2 Is Nothing Then
                            AllOk = False
                        Else

                            Dim CornerUpRight As Point3d = ConvertDoubleToPoint3D(myPoint2)

                            'Corner-Punkte in Arrays speichern
                            Dim myArr As New ArrayList(1)
                            ' Sorts the corners into minimum and maximum. A window with zero width
                            ' or height returns Nothing and ends the whole run; Exit Sub still
                            ' runs the Finally block.
                            myArr = OrderCoordinates(CornerDownLeft, CornerUpRight)
                            If myArr Is Nothing Then
                                MsgBox(txInvalid, MsgBoxStyle.SystemModal)
                                Exit Sub
                            End If
                            Dim P1() As Double = myArr.Item(0)
                            Dim P2() As Double = myArr.Item(1)

                            Dim nP1() As Double = New Double(1) {}
                            Dim nP2() As Double = New Double(1) {}

                            ' Only the first window fixes the start point and the reference extent
                            ' used by all later windows.
                            If windowCount = 0 Then
                                'Die Linke untere Ecke definieren und die diagonale berechnen
                                'the first polyline (rectangle)
                                LeftUp_X = OdPt(0)
                                ' Worked example: start (25,25), factor 0.02 and first window
                                ' (0,0)-(1000,500) give the paper rectangle (25,25)-(45,35).
                                RightDown_X = OdPt(0) + Fac * (P2(0) - P1(0))
                                LeftUp_Y = OdPt(1)
                                RightDown_Y = OdPt(1) + Fac * (P2(1) - P1(1))
                                'the second polyline (cut)
                                LeftDown_X = P1(0)
                                RightUp_X = P2(0)
                                LeftDown_Y = P1(1)
                                RightUp_Y = P2(1)
                                'the first corner
                                LuX = OdPt(0)
                                LuY = OdPt(1)
                            End If


                            ' Horizontal layout: each window's model Y range is forced to that of
                            ' the first window, so all viewports share its height, and the next
                            ' paper X starts after this rectangle plus Delta. Continuing the
                            ' example with Delta 3, a second window 500 wide goes from X 48 to 58.
                            If CutHorz Then 'Schnitt in X-Richtung
                                P1(1) = LeftDown_Y
                                P2(1) = RightUp_Y
                                nP1(1) = LeftUp_Y
                                nP2(1) = RightDown_Y
                                nP1(0) = LuX
                                nP2(0) = LuX + Fac * (P2(0) - P1(0))
                                LuX = nP2(0) + Delta

                            Else 'Schnitt in Y-Richtung
                                P1(0) = LeftDown_X
                                P2(0) = RightUp_X
                                nP1(0) = LeftUp_X
                                nP2(0) = RightDown_X
                                nP1(1) = LuY
                                nP2(1) = LuY + Fac * (P2(1) - P1(1))
                                LuY = nP2(1) + Delta
                            End If

                            ' Draws the adjusted model-space window as a closed polyline on layer
                            ' MVIEW, then moves it with TranslateEntityToUCS.
                            If Square Then
                                Dim myPL As Polyline = DrawRectang(P1, P2, 1)
                                TranslateEntityToUCS(myPL)
                            End If

                            ' The view is made from the adjusted model corners and named from
                            ' windowCount, so within one run the views are numbered 0, 1, 2 and so
                            ' on.
                            Dim myID As ObjectId = CreateNamedView(P1, P2, "mbp_vp" & windowCount.ToString)

                            myDocsView.Add(myID)
                            myDocs.Add(nP1)
                            myDocs.Add(nP2)
                        End If

                    Else
                        AllOk = False
                    End If
                    windowCount += 1

                Catch ex As GrxCAD.Runtime.Exception
                    AllOk = False
                End Try
            Loop Until Not AllOk

            If windowCount > 0 Then
                DrawSection(myDocs, myDocsView, MyScale)
            End If

            Redraw()
            ' Zooms out slightly so the new viewports are not flush with the screen edge.
            SendCommand("_zoom 0.9x" & vbCr)

        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' Runs on every exit path, including the Exit Sub calls inside the Try.
            cev.AddDocumentHandlers()
            Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The view centre is the midpoint of the two corners; Z comes from P1 when it has a third
    ''' element and is 0 otherwise. For example, (0,0)-(1000,500) gives centre (500,250), height 500
    ''' and width 1000. Height is passed before width.
    ''' </summary>
    Private Function CreateNamedView(ByVal P1() As Double, ByVal P2() As Double, ByVal Name As String) As ObjectId
        CreateNamedView = New ObjectId
        Dim P1Dvie() As Double = New Double(2) {}
        Dim deltaX As Double = P2(0) - P1(0)
        Dim deltaY As Double = P2(1) - P1(1)

        P1Dvie(0) = P1(0) + deltaX / 2
        P1Dvie(1) = P1(1) + deltaY / 2
        If P1.Length > 2 Then P1Dvie(2) = P1(2) Else P1Dvie(2) = 0
        Dim myPt3 As Point3d = New Point3d(P1Dvie)
        CreateNamedView = CreateView(myPt3, deltaY, deltaX, Name)
    End Function

    ''' <summary>
    ''' XX holds x,y pairs for five vertices that return to P1. Modus 1 returns a closed polyline on
    ''' layer MVIEW. Any other Modus draws two cut lines and returns Nothing: the left and right
    ''' edges when RadioButton1 is checked, otherwise the bottom and top edges.
    ''' </summary>
    Private Function DrawRectang(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer) As Polyline
        Dim XX(9) As Object

        XX(0) = P1(0)
        XX(1) = P1(1)
        XX(2) = P2(0)
        XX(3) = P1(1)
        XX(4) = P2(0)
        XX(5) = P2(1)
        XX(6) = P1(0)
        XX(7) = P2(1)

        XX(8) = P1(0)
        XX(9) = P1(1)
        'Rechteck oder Schnitt oder alles
        DrawRectang = Nothing
        Dim P11() As Double = New Double(1) {}
        Dim P12() As Double = New Double(1) {}
        Dim P21() As Double = New Double(1) {}
        Dim P22() As Double = New Double(1) {}

        If Modus = 1 Then
            DrawRectang = DrawLWPolyline(XX, True, "MVIEW")
        Else
            If RadioButton1.Checked Then
                P11(0) = P1(0)
                P11(1) = P1(1)
                P12(0) = P1(0)
                P12(1) = P2(1)
                P21(0) = P2(0)
                P21(1) = P1(1)
                P22(0) = P2(0)
                P22(1) = P2(1)

            Else
                P11(0) = P1(0)
                P11(1) = P1(1)
                P12(0) = P2(0)
                P12(1) = P1(1)
                P21(0) = P1(0)
                P21(1) = P2(1)
                P22(0) = P2(0)
                P22(1) = P2(1)

            End If
            DrawCutLine(P11, P12)
            DrawCutLine(P21, P22)
        End If
    End Function

    ''' <summary>
    ''' Draws a rectangle with a notch in its right edge (RadioButton1) or its top edge. The notch
    ''' is Deep long, Dist deep and centred on that edge. Modus 1 returns the closed outline on
    ''' MVIEW; Modus 2, 3 and 4 only draw cut lines and return Nothing.
    ''' </summary>
    Private Function DrawPolygon(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer) As Polyline
        Dim XX(17) As Object

        Dim TheLen As Double = 0
        Dim LCS As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Dim Deep As Double = 0
        Dim Dist As Double = 0
        'x2 y2 x3 y3 x4 y4 x5 y5
        If RadioButton1.Checked Then
            TheLen = P2(1) - P1(1)
        Else
            TheLen = P2(0) - P1(0)
        End If
        Dim strD As String = TextBoxDist.Text
        strD = strD.Replace(".", LCS)
        If IsNumeric(strD) Then Dist = Math.Round(Convert.ToDouble(strD), 2)
        Dim str As String = TextBoxDeep.Text
        str = str.Replace(".", LCS)
        If IsNumeric(str) Then Deep = Math.Round(Convert.ToDouble(str), 2)

        ' When Deep is not shorter than the edge, it is reduced to a third of it. Example: a 20x10
        ' horizontal rectangle with Dist 3 and Deep 50 gives Deep 3.33 and RestLen 3.335, so the
        ' notch runs from (20,3.335) in to (17,3.335), up to (17,6.665) and back out to
        ' (20,6.665).
        If Deep >= TheLen Then Deep = Math.Round(TheLen / 3, 2)
        Dim RestLen As Double = (TheLen - Deep) / 2
        XX(0) = P1(0)
        XX(1) = P1(1)

        XX(2) = P2(0)
        XX(3) = P1(1)

        If RadioButton1.Checked Then
            XX(4) = P2(0)
            XX(5) = P1(1) + RestLen

            XX(6) = P2(0) - Dist
            XX(7) = P1(1) + RestLen

            XX(8) = P2(0) - Dist
            XX(9) = P2(1) - RestLen

            XX(10) = P2(0)
            XX(11) = P2(1) - RestLen

            XX(12) = P2(0)
            XX(13) = P2(1)
        Else
            XX(4) = P2(0)
            XX(5) = P2(1)

            XX(6) = P2(0) - RestLen
            XX(7) = P2(1)

            XX(8) = P2(0) - RestLen
            XX(9) = P2(1) - Dist

            XX(10) = P1(0) + RestLen
            XX(11) = P2(1) - Dist

            XX(12) = P1(0) + RestLen
            XX(13) = P2(1)

        End If


        XX(14) = P1(0)
        XX(15) = P2(1)
        XX(16) = P1(0)
        XX(17) = P1(1)



        'Rechteck oder Schnitt oder alles
        DrawPolygon = Nothing
        Dim P11() As Double = New Double(1) {}
        Dim P12() As Double = New Double(1) {}
        Dim P21() As Double = New Double(1) {}
        Dim P22() As Double = New Double(1) {}


        ' Modus 2 draws the full entry edge and the inner edge of the notch. Modus 3 draws the
        ' entry edge shortened by RestLen at both ends and the inner edge of the notch. Modus 4
        ' draws the shortened entry edge and the full far edge.
        If Modus = 1 Then
            DrawPolygon = DrawLWPolyline(XX, True, "MVIEW")
        ElseIf Modus = 2 Then
            Dim pl1 As Polyline = Nothing
            Dim pl2 As Polyline = Nothing
            If RadioButton1.Checked Then
                P11(0) = P1(0)
                P11(1) = P1(1)
                P12(0) = P1(0)
                P12(1) = P2(1)
                pl1 = DrawCutLine(P11, P12)

                P21(0) = XX(6)
                P21(1) = XX(7)
                P22(0) = XX(8)
                P22(1) = XX(9)
                pl2 = DrawCutLine(P21, P22)

            Else
                P11(0) = P1(0)
                P11(1) = P1(1)
                P12(0) = P2(0)
                P12(1) = P1(1)
                pl1 = DrawCutLine(P11, P12)

                P21(0) = XX(10)
                P21(1) = XX(11)
                P22(0) = XX(8)
                P22(1) = XX(9)
                pl2 = DrawCutLine(P21, P22)

            End If
        ElseIf Modus = 3 Then
            Dim pl1 As Polyline = Nothing
            Dim pl2 As Polyline = Nothing
            If RadioButton1.Checked Then
                P11(0) = P1(0)
                P11(1) = P1(1) + RestLen
                P12(0) = P1(0)
                P12(1) = P2(1) - RestLen
                pl1 = DrawCutLine(P11, P12)

                P21(0) = XX(6)
                P21(1) = XX(7)
                P22(0) = XX(8)
                P22(1) = XX(9)
                pl2 = DrawCutLine(P21, P22)

            Else
                P11(0) = P1(0) + RestLen
                P11(1) = P1(1)
                P12(0) = P2(0) - RestLen
                P12(1) = P1(1)
                pl1 = DrawCutLine(P11, P12)

                P21(0) = XX(10)
                P21(1) = XX(11)
                P22(0) = XX(8)
                P22(1) = XX(9)
                pl2 = DrawCutLine(P21, P22)

            End If
        ElseIf Modus = 4 Then
            Dim pl1 As Polyline = Nothing
            Dim pl2 As Polyline = Nothing
            If RadioButton1.Checked Then
                P11(0) = P1(0)
                P11(1) = P1(1) + RestLen
                P12(0) = P1(0)
                P12(1) = P2(1) - RestLen
                pl1 = DrawCutLine(P11, P12)

                P21(0) = P2(0)
                P21(1) = P1(1)
                P22(0) = P2(0)
                P22(1) = P2(1)
                pl2 = DrawCutLine(P21, P22)

            Else
                P11(0) = P1(0) + RestLen
                P11(1) = P1(1)
                P12(0) = P2(0) - RestLen
                P12(1) = P1(1)
                pl1 = DrawCutLine(P11, P12)

                P21(0) = P1(0)
                P21(1) = P2(1)
                P22(0) = P2(0)
                P22(1) = P2(1)
                pl2 = DrawCutLine(P21, P22)

            End If
        End If

    End Function

    ''' <summary>
    ''' Draws an open two-point polyline on layer 035_CENT.
    ''' </summary>
    Private Function DrawCutLine(ByVal P1() As Double, ByVal P2() As Double) As Polyline
        DrawCutLine = Nothing
        Dim XX(3) As Object
        XX(0) = P1(0)
        XX(1) = P1(1)
        XX(2) = P2(0)
        XX(3) = P2(1)
        DrawCutLine = DrawLWPolyline(XX, False, "035_CENT")
    End Function

    Private Delegate Sub DelgDrawViewport(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer, ByVal V1 As ObjectId, ByVal CScale As String)
    ''' <summary>
    ''' Builds a viewport through the database API. The outline polyline becomes its non-rectangular
    ''' clip, then the stored view, its UCS and the annotation scale are applied, followed by
    ''' optional layer thawing and locking. Invoke moves a call from another thread onto the form's
    ''' thread.
    ''' </summary>
    Private Sub DrawViewport(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer, ByVal V1 As ObjectId, ByVal CScale As String)
        If InvokeRequired Then
            Dim d As New DelgDrawViewport(AddressOf DrawViewport)
            Invoke(d, New Object() {P1, P2, Modus, V1, CScale})
        Else
            Try
                Dim myVport As Polyline
                If Not CheckBox5.Checked Then
                    myVport = DrawRectang(P1, P2, 1)
                Else
                    myVport = DrawPolygon(P1, P2, 1)
                End If

                Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                ' When there is no document it returns after the outline has already been drawn.
                If acDoc Is Nothing Then Exit Sub
                Dim acCurDb As Database = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    ' The document is locked because the form is modeless and writes happen
                    ' outside a command.
                    Using acLckDoc As DocumentLock = acDoc.LockDocument

                        ' Open the Block table for read
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                        Dim acPaperSpc As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                        Dim VsTable As UcsTable = acTrans.GetObject(acCurDb.UcsTableId, OpenMode.ForRead)
                        Dim myEntity As GrxCAD.DatabaseServices.Entity = myVport
                        If Not myEntity Is Nothing Then
                            Dim myObjId As ObjectId = myEntity.ObjectId
                            'New: add Viewport
                            Dim acBView As GrxCAD.DatabaseServices.Viewport = New GrxCAD.DatabaseServices.Viewport
                            acPaperSpc.AppendEntity(acBView)
                            acTrans.AddNewlyCreatedDBObject(acBView, True)
                            ' The clip refers to the outline's ObjectId, so the outline must
                            ' already be in the database when this runs.
                            acBView.NonRectClipEntityId = myObjId
                            acBView.NonRectClipOn = True
                            acBView.[On] = True

                            ' The layer is assigned only when CheckLayer reports MVIEW as present.
                            If CheckLayer("MVIEW", MyDoc, False) Then
                                acBView.Layer = "MVIEW"
                            End If

                            ' CVPORT 1 means paper space is active; the switch to model space
                            ' makes the view and UCS apply inside the viewport.
                            Dim CV As Integer = Application.GetSystemVariable("CVPORT")
                            If CV < 2 Then acDoc.Editor.SwitchToModelSpace()
                            Dim myView As ViewTableRecord = GetViewTableRecord(V1)
                            Dim okX As Double = myView.CenterPoint.X
                            Dim okY As Double = myView.CenterPoint.Y
                            Dim myVCenter As Point2d = New Point2d(okX, okY)
                            Dim myUID As ObjectId
                            Dim myUcs As UcsTableRecord = Nothing
                            If VsTable.Has(myView.Name) Then
                                myUID = VsTable(myView.Name)
                                myUcs = acTrans.GetObject(myUID, OpenMode.ForRead)

                            End If

                            acBView.UcsPerViewport = True
                            Dim myOrigin As Point3d = New Point3d(0, 0, 0)
                            Dim myX As Vector3d = New Vector3d(1, 0, 0)
                            Dim myY As Vector3d = New Vector3d(0, 1, 0)
                            Dim myZ As Vector3d = New Vector3d(0, 0, 1)
                            ' Builds the transform from the world axes to the view's saved UCS and
                            ' makes it the editor's current UCS.
                            Dim myMatrix As Matrix3d = Matrix3d.AlignCoordinateSystem(myOrigin, myX, myY, myZ, myView.Ucs.Origin, myView.Ucs.Xaxis, myView.Ucs.Yaxis, myView.Ucs.Zaxis)
                            acDoc.Editor.CurrentUserCoordinateSystem = myMatrix

                            acDoc.Editor.SetCurrentView(myView)
                            SetVariable("CANNOSCALE", CScale)
                            Dim dimSc As Double = 10 / Fac
                            Dim Newlayer As String = Replace(dimSc.ToString, ".", "")
                            Newlayer = Replace(Newlayer, ",", "")

                            Dim AlayerName As String = "DIM_PS" & Newlayer
                            If CheckBox3.Checked Then
                                VPThawLayer("DIM*", False)
                            End If

                            Dim myDimstyle As String = Application.GetSystemVariable("DIMSTYLE")
                            ' Takes the first six characters of the dimension style name; unless
                            ' they read "dim_ps" in any case, a layer with the style's name is
                            ' thawed in the viewport.
                            Dim Block As String = myDimstyle.Substring(0, Math.Min(6, myDimstyle.Length))
                            If Block.ToLower <> "dim_ps" Then VPThawLayer(myDimstyle, False)

                            If CheckBox1.Checked Then
                                acBView.Locked = True
                            End If

                            acDoc.Editor.SwitchToPaperSpace()
                            acBView.UpdateDisplay()


                            acTrans.Commit()

                        End If


                    End Using


                End Using


                ' Cut lines come after the transaction has been committed; Modus 1 to 3 from
                ' DrawSection becomes 2 to 4 here.
                If CheckBox4.Checked Then
                    If Not CheckBox5.Checked Then
                        DrawRectang(P1, P2, 1 + Modus)
                    Else
                        DrawPolygon(P1, P2, 1 + Modus)
                    End If
                End If

            Catch ex As GrxCAD.Runtime.Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a viewport through COM commands. The outline is drawn first, because "_MVIEW _O _L"
    ''' turns the last entity into the viewport, so nothing may be drawn between the two steps. The
    ''' view name is read from V1 in a transaction that is not committed.
    ''' </summary>
    Private Sub DrawViewportCom(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer, ByVal V1 As ObjectId, ByVal CScale As String)
        ' Get the current document and database
        AcInit()

        Dim myVpname As String = ""
        Dim curDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

        If curDoc Is Nothing Then Exit Sub
        Dim acCurDb As Database = curDoc.Database

        'Define ViewName 
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim myView As ViewTableRecord = CType(acTrans.GetObject(V1, OpenMode.ForRead), ViewTableRecord)
            myVpname = myView.Name
        End Using
        If Not CheckBox5.Checked Then
            DrawRectang(P1, P2, 1)
        Else
            DrawPolygon(P1, P2, 1)
        End If
        AcDoc.SendCommand("_MVIEW _O _L" & vbCr)

        AcDoc.SendCommand("_mspace ")

        ' After _mspace, the active paper viewport is the one just created.
        Dim myVport As GcadVbaLib.GcadPViewport = AcDoc.ActivePViewport
        myVport.Display(True)

        If CheckLayer("MVIEW", MyDoc, False) Then
            myVport.Layer = "MVIEW"

        End If

        Fac = GetFactor(CScale)
        ' Restores the named view in the viewport, and CustomScale then sets its zoom to the
        ' factor.
        AcDoc.SendCommand("_-VIEW _R " & myVpname & vbCr)
        myVport.CustomScale = Fac
        ' Dimension layer suffix: 10 divided by the factor, with separators removed. A factor of
        ' 0.02 gives 500 and layer DIM_PS500; 0.03 gives 333.33 recurring, which becomes a long
        ' run of digits.
        Dim dimSc As Double = 10 / Fac
        Dim Newlayer As String = Replace(dimSc.ToString, ".", "")
        Newlayer = Replace(Newlayer, ",", "")
        Dim AlayerName As String = "DIM_PS" & Newlayer
        ' With CheckBox3, every layer matching DIM* is thawed; otherwise VPFreezeLayers is called
        ' with the scale-specific layer and the DIM_PS prefix.
        If CheckBox3.Checked Then
            VPThawLayer("DIM*", False)
        Else
            VPFreezeLayers(AlayerName, "DIM_PS")
        End If

        Dim myDimstyle As String = Application.GetSystemVariable("DIMSTYLE")
        Dim Block As String = myDimstyle.Substring(0, Math.Min(6, myDimstyle.Length))
        If Block.ToLower <> "dim_ps" Then VPThawLayer(myDimstyle, False)

        If CheckBox1.Checked Then
            myVport.DisplayLocked = True
        End If

        ' Switch to paperspace
        AcDoc.MSpace = False
        myVport.Update()
        ' Regenerates only the active viewport, then adds cut lines if CheckBox4 asks for them.
        AcDoc.Regen(GcadVbaLib.GcRegenType.gcActiveViewport)
        If CheckBox4.Checked Then
            If Not CheckBox5.Checked Then
                DrawRectang(P1, P2, 1 + Modus)
            Else
                DrawPolygon(P1, P2, 1 + Modus)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drops Z and passes the X/Y pairs to the array overload.
    ''' </summary>
    Private Function OrderCoordinates(ByVal P1 As Point3d, ByVal P2 As Point3d) As System.Collections.ArrayList
        'ordnung die Koordinaten von 2 Punkten
        Dim P31(1) As Double
        Dim P32(1) As Double
        'gibt alle Coordinaten einer Verzeichnis 
        P31(0) = P1.Coordinate(0)
        P31(1) = P1.Coordinate(1)

        P32(0) = P2.Coordinate(0)
        P32(1) = P2.Coordinate(1)

        'Die neue Ordnung der Koordinaten
        Dim myArr As System.Collections.ArrayList = OrderCoordinates(P31, P32)

        'Result
        OrderCoordinates = myArr
    End Function

    ''' <summary>
    ''' Returns the lower-left and upper-right corners as two-element arrays. For example, (10,5)
    ''' and (2,8) give (2,5) and (10,8). Equal X or equal Y returns Nothing.
    ''' </summary>
    Private Function OrderCoordinates(ByVal P1 As Double(), ByVal P2 As Double()) As System.Collections.ArrayList
        'ordnung die Koordinaten von 2 Punkten
        OrderCoordinates = New System.Collections.ArrayList(0)
        Dim minX As Double = P1(0)
        Dim anX As Double = P2(0)
        Dim minY As Double = P1(1)
        Dim anY As Double = P2(1)
        Dim P31(1) As Double
        Dim P32(1) As Double
        If minX < anX Then
            P31(0) = minX
            P32(0) = anX
        Else
            If minX = anX Then Return Nothing
            P31(0) = anX
            P32(0) = minX
        End If

        If minY < anY Then
            P31(1) = minY
            P32(1) = anY
        Else
            If minY = anY Then Return Nothing
            P31(1) = anY
            P32(1) = minY
        End If
        OrderCoordinates.Add(P31)
        OrderCoordinates.Add(P32)
        Return OrderCoordinates

    End Function

    ''' <summary>
    ''' Returns Nothing when GetPointUser reports no pick (cancel or Enter). ButtonOk_Click treats
    ''' that as the end of picking.
    ''' </summary>
    Private Function GetPt(ByVal txQ As String, Optional ByVal PtFrom As Point3d = Nothing) As Double()
        'MsgBox "frägt nach Punkte mit Namen der Frage txQ"
        Dim myPtTo As Point3d
        Dim picked As Boolean

        ' A base point equal to the default point, the origin, is treated as no base point.
        If PtFrom = Nothing Then
            myPtTo = GetPointUser(txQ, Nothing, picked)
        Else
            myPtTo = GetPointUser(txQ, PtFrom, picked)
        End If

        If picked Then
            Dim myPto(2) As Double
            'sendet als Result eine Verzeichnis die Germertern des PunktTo 
            myPto(0) = myPtTo.Coordinate(0)
            myPto(1) = myPtTo.Coordinate(1)
            myPto(2) = myPtTo.Coordinate(2)
            Return myPto
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Asks for the opposite corner relative to PtFrom through GetCornerUCS and returns X, Y and Z.
    ''' Both a cancel and a GrxCAD exception give Nothing, and the picking loop treats this as its
    ''' end.
    ''' </summary>
    Private Function GetCorner(ByVal txQ As String, ByVal PtFrom As Point3d) As Double()
        Dim PtTo As Point3d
        Dim picked As Boolean
        'Versucht für Punkte die nicht in direkter Reihenfolge sind
        Try
            'get the End Point
            PtTo = GetCornerUCS(txQ, PtFrom, picked)
            'die Punkte sind valide
            If Not picked Then
                Return Nothing
            Else
                Dim Pto(2) As Double
                'Sendet als Resultat eine Verzeichnis die Germertern des PunktsTo 
                Pto(0) = PtTo.Coordinate(0)
                Pto(1) = PtTo.Coordinate(1)
                Pto(2) = PtTo.Coordinate(2)
                Return Pto
            End If

        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Arr holds two paper corners per window and Varr one view id per window. The chosen layout is
    ''' made current and zoomed to the first and last stored corners, which span the whole row or
    ''' column because rectangles are placed in increasing order. The viewports are then built in
    ''' order.
    ''' </summary>
    Private Sub DrawSection(ByVal Arr As System.Collections.ArrayList, ByVal Varr As System.Collections.ArrayList, ByVal CScale As String)
        'Zeichnet die Viewports
        Try
            Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If acDoc Is Nothing Then Exit Sub
            If Varr.Count = 0 Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            SetActiveLayout(ComboBoxLayout.Text)
            Dim isWindows As Integer = CInt(Arr.Count / 2)
            Dim myT As Integer = 0
            Dim myZ As Integer = Arr.Count - 1
            Dim myPA() As Double = Arr.Item(0)
            Dim myPE() As Double = Arr.Item(myZ)
            Dim myPF As Point3d = New Point3d(myPA(0), myPA(1), 0)
            Dim myPT As Point3d = New Point3d(myPE(0), myPE(1), 0)
            Zoom(myPF, myPT, Nothing, 1)
            ' The scale is added once, before any viewport is built.
            AddScaleToList(CScale)
            For I As Integer = 0 To isWindows - 1 Step 1
                Dim P1() As Double = Arr.Item(I * 2)
                Dim P2() As Double = Arr.Item(I * 2 + 1)
                ' The position code sets which cut lines are drawn. Three windows give 1, 2 and 3;
                ' two give 1 and 3; a single window gives 1, because the first check wins.
                If I = 0 Then
                    myT = 1
                ElseIf I = isWindows - 1 Then
                    myT = 3
                Else
                    myT = 2
                End If
                DrawViewportCom(P1, P2, myT, Varr.Item(I), CScale)
            Next I
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' RadioButton1 selects horizontal placement and RadioButton2 vertical.
    ''' </summary>
    Private Sub ButtonHoriz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonHoriz.Click
        RadioButton1.Checked = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RadioButton2.Checked = True
    End Sub

    Private Sub ToolStripButtonMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMove.Click
        If LastSection Is Nothing Then Exit Sub
    End Sub

    Private Sub ToolStripButtonUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUndo.Click
        If LastSection Is Nothing Then Exit Sub
    End Sub

    ''' <summary>
    ''' Builds a 4x4 translation matrix whose last column holds at minus from; for example, from
    ''' (1,2,0) to (4,6,0) gives an offset of (3,4,0).
    ''' </summary>
    Private Function TranslateMatrix(ByVal from, ByVal at)
        Dim xfrom(,) As Double = New Double(3, 3) {}
        xfrom(0, 0) = 1
        xfrom(0, 1) = 0
        xfrom(0, 2) = 0
        xfrom(0, 3) = at(0) - from(0)
        xfrom(1, 0) = 0
        xfrom(1, 1) = 1
        xfrom(1, 2) = 0
        xfrom(1, 3) = at(1) - from(1)
        xfrom(2, 0) = 0
        xfrom(2, 1) = 0
        xfrom(2, 2) = 1
        xfrom(2, 3) = at(2) - from(2)
        xfrom(3, 0) = 0
        xfrom(3, 1) = 0
        xfrom(3, 2) = 0
        xfrom(3, 3) = 1
        Return xfrom
    End Function

    ''' <summary>
    ''' Refreshes only the layout list; the scale list and its selection stay as they are.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Setzt Layoutwahl zurück
        AcInit()
        Dim MyI As Integer = FillComboLayouts(MyDoc)
        SetCombo(MyI)
    End Sub

    ''' <summary>
    ''' Metric only ever changes to False, when MEASUREMENT is 0.
    ''' </summary>
    Private Sub AcInit()
        'AutoCAD-Applikation zuweisen
        Acad = GetObject(, "GCAD.Application")
        'Referenz auf AutoCAD-Programm setzen
        AcDoc = Acad.ActiveDocument
        If Application.GetSystemVariable("MEASUREMENT") = 0 Then Metric = False
        MyDocFullName = GetCurrentDrawingFullname()
    End Sub

    ''' <summary>
    ''' While the form is docked, KeepFocus holds focus during the drop-down so the list stays open;
    ''' the DropDownClosed handlers release it. The scale combo handlers below work the same way.
    ''' </summary>
    Private Sub ComboBoxLayout_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLayout.DropDown
        If Not psAvp.Dock.Equals(0) Then
            psAvp.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBoxLayout_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLayout.DropDownClosed
        If Not psAvp.Dock.Equals(0) Then
            psAvp.KeepFocus = False
        End If
    End Sub

    Private Sub ComboBoxMst_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxMst.DropDown
        If Not psAvp.Dock.Equals(0) Then
            psAvp.KeepFocus = True
        End If
    End Sub

    Private Sub ComboBoxMst_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxMst.DropDownClosed
        If Not psAvp.Dock.Equals(0) Then
            psAvp.KeepFocus = False
        End If
    End Sub
End Class
