' Builds a row or column of layout viewports, each showing a model-space window the user picks. On
' load, the form restores its stored control values and starts a timer that polls the active
' drawing until the layout and scale lists can be filled; after that, drawing-change events refill
' them. ButtonOk forces TILEMODE to 1 and loops over window picks. For each window it creates a
' named view and computes a paper rectangle from the start point, the scale factor Fac and the
' gap. DrawSection then hands each rectangle and view to DrawViewport, which creates the clipped
' viewport. Document handlers on cev are paused for the whole run and restored in a Finally block.
Imports Zw = ZwSoft.ZwCAD
Imports Zwg = ZwSoft.ZwCAD.Geometry
Imports Zwa = ZwSoft.ZwCAD.ApplicationServices
Imports Zwd = ZwSoft.ZwCAD.DatabaseServices
Imports Zwr = ZwSoft.ZwCAD.Runtime
Imports System.Runtime.InteropServices.Marshal

Public Class clsAutoViewport
    ''' <summary>
    ''' Raised by DrawingChanged before the combos are reloaded, so listeners hear about a document
    ''' switch even while the form is disabled.
    ''' </summary>
    Event DwgChanged()
    Public RestoreMe As Boolean = False
    Private MyDoc As Zwa.Document
    ''' <summary>
    ''' Starts True and is only ever set to False, in GetSettings and AcInit, when MEASUREMENT is 0.
    ''' It chooses between imperial and metric defaults.
    ''' </summary>
    Dim Metric As Boolean = True
    Dim tt1 As New ToolTip()
    Dim LastSection As Object
    ''' <summary>
    ''' Created in the Load handler and ticks every 3 s until a drawing name has been seen, then
    ''' stops. Nothing in this class starts it again, so later document switches reach the form
    ''' through DrawingChanged.
    ''' </summary>
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Path of the drawing last handled. The timer compares it with the current path, ignoring
    ''' case, to detect a different drawing.
    ''' </summary>
    Dim MyDocFullName As String = ""
    ''' <summary>
    ''' Converts model-space sizes to paper-space sizes and sets the DIM_PS layer suffix in
    ''' DrawViewport. ButtonOk replaces it from the scale combo on every run; until then it is 0.5.
    ''' </summary>
    Dim Fac As Double = 0.5
    ''' <summary>
    ''' Supplies DrawingChanged. ButtonOk stops its document handlers while the user picks points
    ''' and re-adds them in Finally.
    ''' </summary>
    Public WithEvents cev As CADEvents

    '///////////////////////////////////////////////
    ' translations
    '///////////////////////////////////////////////
    Dim txSelectPoint As String = "Punkt wählen:"
    Dim txCornerDownLeft As String = "Ecke unten links:"
    Dim txConerUpRight As String = "Ecke oben rechts:"
    Dim txFirstWindows As String = "Erstes Fenster"
    Dim txMoreWindows As String = "Weiteres Fenster"
    Dim txPointonLayout As String = "Startpunkt auf Layout wählen (unten links)"
    Public txTitle As String = "CALDATEC - Auto-Mansfen"
    Dim txMoveFrom As String = "Verschieben von Punkt:"
    Dim txMoveTo As String = "Verschieben nach:"
    Dim txRefresh As String = "Aktualisieren"
    Dim txInvalid As String = "Ungültiger Punkt"
    '///////////////////////////////////////////////
    Private Delegate Sub DelgSetCombo(ByVal I As Integer)
    Private Delegate Sub DelgSetComboScale(ByVal I As Integer)
    Private Delegate Function DelgFillScale(ByVal xDoc As Zwa.Document) As Integer
    Private Delegate Function DelgFillCombo(ByVal xDoc As Zwa.Document) As Integer
    Private Delegate Sub DelgDrawViewport(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer, ByVal V1 As Zwd.ObjectId, ByVal CScale As String)
    ''' <summary>
    ''' Only ZwCAD runtime exceptions from reading settings are swallowed. The timer is started even
    ''' when reading settings fails.
    ''' </summary>
    Private Sub frmAutoViewport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Timer1 = New System.Windows.Forms.Timer()

        Common.hp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Common.hp.SetHelpKeyword(Me, "Auto-Mansfen")
        Try
            Call GetSettings()
            tt1.SetToolTip(Button1, txPointonLayout)
            tt1.SetToolTip(Button3, txRefresh)
            ToolStripButtonMove.Visible = False
            ToolStripButtonUndo.Visible = False
        Catch eS As Zwr.Exception
        End Try
        Me.Timer1.Interval = 3000
        Me.Timer1.Start()
    End Sub

    ''' <summary>
    ''' Reloads when the current drawing path differs from MyDocFullName (ignoring case) or the
    ''' layout combo is empty. On the first tick MyDocFullName is "", so any open drawing triggers a
    ''' reload. An empty path keeps the timer running, so polling continues until a named drawing is
    ''' active.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Debug.Print("clsAutoViewport: Timer running")
        Dim myDocFN As String
        Dim MyCmbCount As Integer
        Dim V As Object
        Try
            myDocFN = basCADComDotNET.GetCurrentDrawingFullname()
            MyCmbCount = ComboBoxLayout.Items.Count
            If myDocFN.ToLower <> MyDocFullName.ToLower Or MyCmbCount = 0 Then
                MyDocFullName = myDocFN
                If MyDocFullName <> "" Then
                    ' MAXACTVP is only displayed here; this class does not change it.
                    V = Zwa.Application.GetSystemVariable("MAXACTVP")
                    If Not V Is Nothing Then TextBoxMaxActv.Text = V.ToString
                    If MyDocFullName = "" Then MyDocFullName = basCADComDotNET.GetCurrentDrawingFullname()
                    ' The timer is stopped before the reload, so only one successful tick fills
                    ' the combos.
                    Timer1.Stop()
                    ReloadCombo()
                End If
            End If
        Catch eS As Zwr.Exception
        End Try
    End Sub

    Private Sub DrawingChanged(ByVal sender As Object, ByVal e As Zwa.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
        If Me.Enabled Then ReloadCombo()
    End Sub
    ''' <summary>
    ''' Fills the scale combo first and then the layout combo. Each Fill method returns the index to
    ''' select, and the matching Set method applies it on the UI thread. Nothing happens when no
    ''' document is active.
    ''' </summary>
    Sub ReloadCombo()
        Try
            MyDoc = Zwa.Application.DocumentManager.MdiActiveDocument
            If Not MyDoc Is Nothing Then
                Dim MyMstItem As Integer = FillComboScale(MyDoc)
                SetComboScale(MyMstItem)
                Dim MyCombo As Integer = FillComboLayouts(MyDoc)
                SetCombo(MyCombo)
            End If
        Catch eS As Zwr.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stored control values win; the defaults below fill only empty boxes, imperial ones when
    ''' MEASUREMENT is 0.
    ''' </summary>
    Private Sub GetSettings()
        ' The same ProgName is set in SaveSettings, so reading and saving address the same name.
        Common.ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each bCtrl As Control In Me.Controls
            Common.ReadControls(bCtrl, 0)
        Next
        If Zwa.Application.GetSystemVariable("MEASUREMENT") = 0 Then Metric = False
        ' TextBoxDist is the gap between neighbouring viewports in ButtonOk and the notch depth in
        ' DrawPolygon. Its defaults are 0.12 imperial and 3 metric.
        If TextBoxDist.Text = "" Then
            If Not Metric Then
                Dim H As Double = 0.12
                TextBoxDist.Text = H.ToString
            Else
                Dim H As Double = 3
                TextBoxDist.Text = H.ToString
            End If
        End If
        ' TextBoxDeep is the notch length in DrawPolygon, which limits it to a third of the
        ' viewport width. Its defaults are 2 imperial and 50 metric.
        If TextBoxDeep.Text = "" Then
            If Not Metric Then
                Dim H As Double = 2
                TextBoxDeep.Text = H.ToString
            Else
                Dim H As Double = 50
                TextBoxDeep.Text = H.ToString
            End If
        End If
        ' TextBox1 and TextBox2 hold the x and y of the lower-left paper-space start point.
        ' Button1 can fill them from a picked point.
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
    ''' ButtonOk calls this before reading any box, so the values of the run being started are
    ''' stored even if that run is cancelled.
    ''' </summary>
    Private Sub SaveSettings()
        Common.ProgName = "TELVOVAN-Tools\" & Me.Name
        For Each bCtrl As Control In Me.Controls
            Common.SaveControls(bCtrl, 0)
        Next
        Common.SaveTextBoxValues(Me)
    End Sub
    ''' <summary>
    ''' Selecting an index here fires the combo's own change handling on the UI thread. The index
    ''' comes from FillComboLayouts.
    ''' </summary>
    Private Sub SetCombo(ByVal I As Integer)


        If Me.InvokeRequired Then
            Dim d As New DelgSetCombo(AddressOf SetCombo)
            Me.Invoke(d, New Object() {I})
        Else
            ComboBoxLayout.SelectedIndex = I
        End If

    End Sub
    Private Sub SetComboScale(ByVal I As Integer)


        If Me.InvokeRequired Then
            Dim d As New DelgSetComboScale(AddressOf SetComboScale)
            Me.Invoke(d, New Object() {I})
        Else
            ComboBoxMst.SelectedIndex = I
        End If

    End Sub

    ''' <summary>
    ''' Lists every layout name except "Model" and returns the combo position of the current layout.
    ''' J counts only added names, so it matches the combo index. Example: Model, Layout1 and
    ''' Layout2 with Layout2 current gives items [Layout1, Layout2] and returns 1. If the current
    ''' layout is not found, 0 is returned.
    ''' </summary>
    Private Function FillComboLayouts(ByVal xDoc As Zwa.Document) As Integer
        If Me.InvokeRequired Then
            Dim d As New DelgFillCombo(AddressOf FillComboLayouts)
            Return Me.Invoke(d, New Object() {xDoc})
        Else
            Dim xDb As Zwd.Database
            Dim pLayoutMgr As Zwd.LayoutManager
            Dim I As Integer
            Dim pCurLayoutName As String
            Dim pLayoutDict As Zwd.DBDictionary
            Dim J As Integer
            Dim pItem As Zwd.DBDictionaryEntry
            Dim LayoutName As String
            I = 0
            ComboBoxLayout.Items.Clear()
            xDb = xDoc.Database
            pLayoutMgr = Zwd.LayoutManager.Current

            ' Only reads happen inside this transaction, so the Using block ends it without a
            ' Commit.
            Using pBTrans As Zwd.Transaction = xDb.TransactionManager.StartTransaction
                pCurLayoutName = pLayoutMgr.CurrentLayout
                pLayoutDict = pBTrans.GetObject(xDb.LayoutDictionaryId, Zwd.OpenMode.ForRead)
                J = 0
                For Each pItem In pLayoutDict
                    LayoutName = pItem.Key
                    If LayoutName <> "Model" Then
                        ComboBoxLayout.Items.Add(LayoutName)
                        If pCurLayoutName.ToLower = LayoutName.ToLower Then
                            I = J
                        End If
                        J += 1
                    End If
                Next

            End Using
            Return I
        End If
    End Function
    ''' <summary>
    ''' Fills the fixed list 1:1 to 1:100 and returns the index whose denominator lies within 0.1 of
    ''' DIMSCALE. Example: DIMSCALE 25 matches at index 9 ("1:25"). If nothing matches, the result
    ''' is 0, which selects 1:1.
    ''' </summary>
    Private Function FillComboScale(ByVal xDoc As Zwa.Document) As Integer
        If Me.InvokeRequired Then
            Dim d As New DelgFillScale(AddressOf FillComboScale)
            Return Me.Invoke(d, New Object() {xDoc})
        Else
            ComboBoxMst.Items.Clear()
            Dim Irc As Integer = 0
            Dim maßZ() As Integer = {1, 2, 3, 4, 5, 8, 10, 16, 20, 25, 30, 40, 50, 100}
            For A As Integer = 0 To maßZ.Length - 1
                Dim mFakS As String = "1:" & maßZ(A).ToString
                Dim Itm As New CmbItem(mFakS, "", "")
                ComboBoxMst.Items.Add(Itm)
                Dim DimScl As Double = Zwa.Application.GetSystemVariable("DIMSCALE")
                Dim DS As Double = DimScl - maßZ(A)
                If Math.Abs(DS) < 0.1 Then Irc = A
            Next
            Return Irc
        End If
    End Function

    Private Sub ButtonEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Activates the layout chosen in the combo before prompting, so the point is picked there. The
    ''' x and y are rounded to 2 decimals. If the user cancels, the boxes stay unchanged.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        AcInit()
        basCADComDotNET.SetActiveLayout(ComboBoxLayout.Text)
        Dim P1() As Double = GetPt(txSelectPoint)
        If Not P1 Is Nothing Then
            TextBox1.Text = Math.Round(P1(0), 2).ToString
            TextBox2.Text = Math.Round(P1(1), 2).ToString
        End If
    End Sub

    Private Sub ButtonOk_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOk.Click
        AcInit()
        SaveSettings()
        ' Dots in the text boxes are replaced with the culture's decimal separator, so "12.5"
        ' parses under a comma culture. Any text that is not numeric becomes 0.
        Dim nDzS As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Try
            Dim Hor As Boolean = False
            Dim wCutLine As Boolean = False
            If RadioButton1.Checked = True Then Hor = True
            If CheckBox2.Checked = True Then wCutLine = True
            ' A TILEMODE of 0 means a layout is active. Setting it to 1 makes the window picks
            ' below happen in model space.
            Dim till As Integer = CInt(Zwa.Application.GetSystemVariable("TILEMODE"))

            If till = 0 Then
                basCADComDotNET.SetVariable("TILEMODE", 1)
            End If

            ' The loop runs until a corner prompt is cancelled or a runtime exception occurs. Lo
            ' picks the first-window or next-window prompt and numbers the named views mbp_vp0,
            ' mbp_vp1 and so on.
            Dim Err As Boolean = True
            Dim Lo As Integer = 0
            Dim VPor As New ArrayList(1)
            Dim VNA As New ArrayList(1)
            Dim P1(), Pn1(), Pn2() As Double
            Dim X1, X2, Y1, Y2, Dx1, Dx2, Dy1, Dy2 As Double
            Dim WTmp As String
            P1 = New Double(1) {}
            WTmp = TextBox1.Text
            WTmp = WTmp.Replace(".", nDzS)
            If IsNumeric(WTmp) Then P1(0) = Math.Round(Convert.ToDouble(WTmp), 2) Else P1(0) = 0
            WTmp = TextBox2.Text
            WTmp = WTmp.Replace(".", nDzS)
            If IsNumeric(WTmp) Then P1(1) = Math.Round(Convert.ToDouble(WTmp), 2) Else P1(1) = 0
            Dim RcX, RcY As Double
            Dim ZdFens As Double
            RcX = 0
            RcY = 0
            ZdFens = 0
            ' With CheckBox5, the notched outlines of DrawPolygon are used and the gap is forced
            ' to 0, so the viewports butt together. Otherwise TextBoxDist sets the gap.
            If CheckBox5.Checked Then
                ZdFens = 0
            Else
                WTmp = TextBoxDist.Text
                WTmp = WTmp.Replace(".", nDzS)
                If IsNumeric(WTmp) Then ZdFens = Math.Round(Convert.ToDouble(WTmp), 2) Else ZdFens = 0
            End If
            Dim OL As Zwd.Layout
            Dim myH As String
            OL = basCADComDotNET.GetCurrentLayout
            basInit.AcadActivate()
            myH = ComboBoxMst.Text
            ' Fac scales each model window to paper size. For example, with Fac 0.04 a window 500
            ' wide becomes 20 wide on paper.
            Fac = Common.GetFactor(myH)
            cev.StopDocumentHandlers()
            Dim Pv1(), Pv2() As Double
            Do While Err = True
                Try
                    Dim CStx As String = ""
                    If Lo = 0 Then CStx = txFirstWindows Else CStx = txMoreWindows
                    Dim Pn0() As Double = GetPt(CStx & " " & txCornerDownLeft)
                    If Not Pn0 Is Nothing Then
                        Dim Pk0 As Zwg.Point3d = basCADComDotNET.ConvertDoubleToPoint3D(Pn0)
                        Pn1 = GetCorner(txConerUpRight, Pk0)
                        If Pn1 Is Nothing Then
                            Err = False
                        Else
                            Dim Pk1 As Zwg.Point3d = basCADComDotNET.ConvertDoubleToPoint3D(Pn1)
                            Dim OrdList As New ArrayList(1)
                            ' Returns the lower-left and upper-right corners, or Nothing when the
                            ' two picks share an x or a y. In that case the message is shown and
                            ' the Sub exits. The outer Finally still re-adds the document
                            ' handlers.
                            OrdList = OrderCoordinates(Pk0, Pk1)
                            If OrdList Is Nothing Then
                                MsgBox(txInvalid, MsgBoxStyle.SystemModal)
                                Exit Sub
                            End If
                            Pn1 = OrdList(0)
                            Pn2 = OrdList(1)
                            Pv1 = New Double(1) {}
                            Pv2 = New Double(1) {}
                            ' The first window fixes the reference. Its paper extent (X1 to X2, Y1
                            ' to Y2) and its model extent (Dx1 to Dx2, Dy1 to Dy2) are kept, and
                            ' the placement cursor RcX/RcY starts at the start point.
                            If Lo = 0 Then
                                X1 = P1(0)
                                X2 = P1(0) + Fac * (Pn2(0) - Pn1(0))
                                Y1 = P1(1)
                                Y2 = P1(1) + Fac * (Pn2(1) - Pn1(1))
                                Dx1 = Pn1(0)
                                Dx2 = Pn2(0)
                                Dy1 = Pn1(1)
                                Dy2 = Pn2(1)
                                RcX = P1(0)
                                RcY = P1(1)
                            End If
                            ' In horizontal mode every window takes the first window's model
                            ' y-range, so all viewports share one height, and they are placed left
                            ' to right. Example: start (10,20), Fac 0.04, gap 3, first window x
                            ' 0..500 and y 0..300 gives paper (10,20)-(30,32) and RcX 33. A second
                            ' window spanning x 600..850 then becomes paper x 33..43, y 20..32.
                            If Hor Then
                                Pn1(1) = Dy1
                                Pn2(1) = Dy2
                                Pv1(1) = Y1
                                Pv2(1) = Y2
                                Pv1(0) = RcX
                                Pv2(0) = RcX + Fac * (Pn2(0) - Pn1(0))
                                RcX = Pv2(0) + ZdFens
                            Else
                                Pn1(0) = Dx1
                                Pn2(0) = Dx2
                                Pv1(0) = X1
                                Pv2(0) = X2
                                Pv1(1) = RcY
                                Pv2(1) = RcY + Fac * (Pn2(1) - Pn1(1))
                                RcY = Pv2(1) + ZdFens
                            End If
                            ' Draws the model-window outline on layer MVIEW, then translates it to
                            ' the current UCS.
                            If wCutLine Then
                                Dim pg1 As Zwd.Polyline = DrawRectang(Pn1, Pn2, 1)
                                basCADComDotNET.TranslateEntityToUCS(pg1)
                            End If
                            ' Each window adds one named view to VNA and two corner arrays to
                            ' VPor, so VPor always holds twice as many items as VNA. DrawSection
                            ' relies on this pairing.
                            Dim NewView As Zwd.ObjectId = CreateNamedView(Pn1, Pn2, "mbp_vp" & Lo.ToString)
                            VNA.Add(NewView)
                            VPor.Add(Pv1)
                            VPor.Add(Pv2)
                        End If
                    Else
                        Err = False
                    End If
                    Lo += 1
                Catch exc As Zwr.Exception
                    Err = False
                End Try
            Loop
            If Lo > 0 Then
                ' Creates the viewports from the collected rectangles and views. The view names
                ' carry the scale text myH.
                DrawSection(VPor, VNA, myH)
            End If
            basCADComDotNET.Redraw()
        Catch eS As Zwr.Exception
        Finally
            cev.AddDocumentHandlers()
        End Try
    End Sub
    ''' <summary>
    ''' Centres the view on the midpoint of the window, using its width ab and height lat. The z
    ''' value comes from P1 only when P1 has three elements. The two-element corners from
    ''' OrderCoordinates therefore give z = 0.
    ''' </summary>
    Private Function CreateNamedView(ByVal P1() As Double, ByVal P2() As Double, ByVal Name As String) As Zwd.ObjectId
        Dim bRc As New Zwd.ObjectId
        Dim zcVw(2) As Double
        Dim ab, lat As Double
        ab = (P2(0) - P1(0))
        lat = P2(1) - P1(1)
        zcVw(0) = P1(0) + ab / 2
        zcVw(1) = P1(1) + lat / 2
        If P1.Length > 2 Then
            zcVw(2) = P1(2)
        Else
            zcVw(2) = 0
        End If
        Dim kPt As New Zwg.Point3d(zcVw)
        bRc = basCADComDotNET.CreateView(kPt, lat, ab, Name)
        Return bRc
    End Function
    ''' <summary>
    ''' pLL is a closed rectangle of five x,y vertices, running counterclockwise from lower-left and
    ''' back. Modus 1 draws it on layer MVIEW and returns it. Any other Modus draws two cut lines
    ''' and returns Nothing. With RadioButton1 those are the left and right edges; otherwise they
    ''' are the bottom and top edges.
    ''' </summary>
    Private Function DrawRectang(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer) As Zwd.Polyline
        Dim pLL(9) As Object
        pLL(0) = P1(0)
        pLL(1) = P1(1)
        pLL(2) = P2(0)
        pLL(3) = P1(1)
        pLL(4) = P2(0)
        pLL(5) = P2(1)
        pLL(6) = P1(0)
        pLL(7) = P2(1)
        pLL(8) = P1(0)
        pLL(9) = P1(1)
        Dim bRc As Zwd.Polyline = Nothing
        Dim Plt1(1), Plt2(1), Plt1A(1), Plt2A(1) As Double
        If Modus = 1 Then
            bRc = basCADComDotNET.DrawLWPolyline(pLL, True, "MVIEW")
        Else
            If RadioButton1.Checked Then
                Plt1(0) = P1(0)
                Plt1(1) = P1(1)
                Plt2(0) = P1(0)
                Plt2(1) = P2(1)
                Plt1A(0) = P2(0)
                Plt1A(1) = P1(1)
                Plt2A(0) = P2(0)
                Plt2A(1) = P2(1)
            Else
                Plt1(0) = P1(0)
                Plt1(1) = P1(1)
                Plt2(0) = P2(0)
                Plt2(1) = P1(1)
                Plt1A(0) = P1(0)
                Plt1A(1) = P2(1)
                Plt2A(0) = P2(0)
                Plt2A(1) = P2(1)
            End If
            DrawCutLine(Plt1, Plt2)
            DrawCutLine(Plt1A, Plt2A)
        End If
        Return bRc
    End Function

    ''' <summary>
    ''' Builds a nine-vertex outline with a rectangular notch in the right edge (horizontal) or the
    ''' top edge (vertical). The notch has depth BrGap and length ltl, and Dlt is the margin on each
    ''' side of it. Example: height 12 and Deep 50 gives ltl = 4 (since 50 ≥ 12) and Dlt = 4, so the
    ''' notch runs from y+4 to y+8.
    ''' </summary>
    Private Function DrawPolygon(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer) As Zwd.Polyline
        Dim pLL(17) As Object
        Dim Dlt As Double = 0

        Dim nDzS As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Dim BrFens, BrGap, ltl As Double
        BrFens = 0
        BrGap = 0
        ltl = 0
        If RadioButton1.Checked Then
            BrFens = P2(1) - P1(1)
        Else
            BrFens = P2(0) - P1(0)
        End If
        Dim WTmp As String
        WTmp = TextBoxDist.Text
        WTmp = WTmp.Replace(".", nDzS)
        If IsNumeric(WTmp) Then BrGap = Math.Round(Convert.ToDouble(WTmp), 2)
        WTmp = TextBoxDeep.Text
        WTmp = WTmp.Replace(".", nDzS)
        If IsNumeric(WTmp) Then ltl = Math.Round(Convert.ToDouble(WTmp), 2)
        ' A notch as long as or longer than the edge would leave no margin, so it is cut to a
        ' third of the edge, rounded to 2 decimals.
        If ltl >= BrFens Then ltl = Math.Round(BrFens / 3, 2)
        Dlt = (BrFens - ltl) / 2

        pLL(0) = P1(0)
        pLL(1) = P1(1)
        pLL(2) = P2(0)
        pLL(3) = P1(1)
        If RadioButton1.Checked Then
            pLL(4) = P2(0)
            pLL(5) = P1(1) + Dlt
            pLL(6) = P2(0) - BrGap
            pLL(7) = P1(1) + Dlt
            pLL(8) = P2(0) - BrGap
            pLL(9) = P2(1) - Dlt
            pLL(10) = P2(0)
            pLL(11) = P2(1) - Dlt
            pLL(12) = P2(0)
            pLL(13) = P2(1)
        Else
            pLL(4) = P2(0)
            pLL(5) = P2(1)
            pLL(6) = P2(0) - Dlt
            pLL(7) = P2(1)
            pLL(8) = P2(0) - Dlt
            pLL(9) = P2(1) - BrGap
            pLL(10) = P1(0) + Dlt
            pLL(11) = P2(1) - BrGap
            pLL(12) = P1(0) + Dlt
            pLL(13) = P2(1)
        End If
        pLL(14) = P1(0)
        pLL(15) = P2(1)
        pLL(16) = P1(0)
        pLL(17) = P1(1)

        Dim pLAr As Zwd.Polyline = Nothing
        Dim Plt1(1), Plt2(1), Plt1A(1), Plt2A(1) As Double
        If Modus = 1 Then

            pLAr = basCADComDotNET.DrawLWPolyline(pLL, True, "MVIEW")


        ElseIf Modus = 2 Then
            Dim plt01, plt02 As Zwd.Polyline
            plt01 = Nothing
            plt02 = Nothing
            If RadioButton1.Checked Then
                Plt1(0) = P1(0)
                Plt1(1) = P1(1)
                Plt2(0) = P1(0)
                Plt2(1) = P2(1)
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = pLL(6)
                Plt1A(1) = pLL(7)
                Plt2A(0) = pLL(8)
                Plt2A(1) = pLL(9)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            Else
                Plt1(0) = P1(0)
                Plt1(1) = P1(1)
                Plt2(0) = P2(0)
                Plt2(1) = P1(1)
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = pLL(10)
                Plt1A(1) = pLL(11)
                Plt2A(0) = pLL(8)
                Plt2A(1) = pLL(9)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            End If
        ElseIf Modus = 3 Then
            Dim plt01, plt02 As Zwd.Polyline
            plt01 = Nothing
            plt02 = Nothing
            If RadioButton1.Checked Then
                Plt1(0) = P1(0)
                Plt1(1) = P1(1) + Dlt
                Plt2(0) = P1(0)
                Plt2(1) = P2(1) - Dlt
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = pLL(6)
                Plt1A(1) = pLL(7)
                Plt2A(0) = pLL(8)
                Plt2A(1) = pLL(9)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            Else
                Plt1(0) = P1(0) + Dlt
                Plt1(1) = P1(1)
                Plt2(0) = P2(0) - Dlt
                Plt2(1) = P1(1)
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = pLL(10)
                Plt1A(1) = pLL(11)
                Plt2A(0) = pLL(8)
                Plt2A(1) = pLL(9)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            End If

        ElseIf Modus = 4 Then
            Dim plt01, plt02 As Zwd.Polyline
            plt01 = Nothing
            plt02 = Nothing
            If RadioButton1.Checked Then
                Plt1(0) = P1(0)
                Plt1(1) = P1(1) + Dlt
                Plt2(0) = P1(0)
                Plt2(1) = P2(1) - Dlt
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = P2(0)
                Plt1A(1) = P1(1)
                Plt2A(0) = P2(0)
                Plt2A(1) = P2(1)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            Else
                Plt1(0) = P1(0) + Dlt
                Plt1(1) = P1(1)
                Plt2(0) = P2(0) - Dlt
                Plt2(1) = P1(1)
                plt01 = DrawCutLine(Plt1, Plt2)
                Plt1A(0) = P1(0)
                Plt1A(1) = P2(1)
                Plt2A(0) = P2(0)
                Plt2A(1) = P2(1)
                plt02 = DrawCutLine(Plt1A, Plt2A)
            End If
        End If
        Return pLAr
    End Function
    ''' <summary>
    ''' Draws an open two-vertex polyline from P1 to P2 on layer 035_CENT.
    ''' </summary>
    Private Function DrawCutLine(ByVal P1() As Double, ByVal P2() As Double) As Zwd.Polyline
        Dim bRc As Zwd.Polyline = Nothing
        Dim pL(3) As Object
        pL(0) = P1(0)
        pL(1) = P1(1)
        pL(2) = P2(0)
        pL(3) = P2(1)
        bRc = basCADComDotNET.DrawLWPolyline(pL, False, "035_CENT")
        Return bRc
    End Function

    ''' <summary>
    ''' Draws the clip outline first, so it already has an ObjectId when the new viewport is
    ''' appended to paper space and clipped to it. The viewport is then made current through CVPORT.
    ''' This makes SetCurrentView and the UCS apply to it rather than to the previously active
    ''' viewport.
    ''' </summary>
    Private Sub DrawViewport(ByVal P1() As Double, ByVal P2() As Double, ByVal Modus As Integer, ByVal V1 As Zwd.ObjectId, ByVal CScale As String)
        If Me.InvokeRequired Then
            Dim d As New DelgDrawViewport(AddressOf DrawViewport)
            Me.Invoke(d, New Object() {P1, P2, Modus, V1, CScale})
        Else

            Try
                Dim bRc As Zwd.Polyline
                If CheckBox5.Checked = False Then
                    bRc = DrawRectang(P1, P2, 1)
                Else
                    bRc = DrawPolygon(P1, P2, 1)
                End If
                Dim curDocument As Zwa.Document = Zwa.Application.DocumentManager.MdiActiveDocument
                If curDocument Is Nothing Then
                    Exit Sub
                End If
                Dim ThisDb As Zwd.Database
                ThisDb = curDocument.Database

                Using ThisTransaction As Zwd.Transaction = ThisDb.TransactionManager.StartTransaction
                    Using ThisLock As Zwa.DocumentLock = curDocument.LockDocument

                        Dim pCurBlockTable As Zwd.BlockTable = CType(ThisTransaction.GetObject(ThisDb.BlockTableId, Zwd.OpenMode.ForRead), Zwd.BlockTable)
                        Dim ThisModelSpaceRecord As Zwd.BlockTableRecord = CType(ThisTransaction.GetObject(pCurBlockTable(Zwd.BlockTableRecord.PaperSpace), Zwd.OpenMode.ForWrite), Zwd.BlockTableRecord)

                        Dim pUCSTbl As Zwd.UcsTable = CType(ThisTransaction.GetObject(ThisDb.UcsTableId, Zwd.OpenMode.ForRead), Zwd.UcsTable)


                        Dim SelectedEntity As Zwd.Entity = bRc
                        If Not SelectedEntity Is Nothing Then
                            Dim NewPl As Zwd.ObjectId = SelectedEntity.ObjectId
                            Dim NewV As New Zwd.Viewport()
                            ThisModelSpaceRecord.AppendEntity(NewV)
                            ThisTransaction.AddNewlyCreatedDBObject(NewV, True)

                            NewV.NonRectClipEntityId = NewPl
                            NewV.NonRectClipOn = True
                            NewV.On = True
                            If basLayertools.CheckLayer("MVIEW", MyDoc, False) Then NewV.Layer = "MVIEW"
                            Dim VpNr As Integer = CInt(Zwa.Application.GetSystemVariable("CVPORT"))

                            ' A CVPORT below 2 means paper space itself is active, so the editor
                            ' switches into model space before the new viewport is activated.
                            If VpNr < 2 Then curDocument.Editor.SwitchToModelSpace()
                            ' The new viewport becomes the active one, so that the view and UCS below are its own.
                            Zwa.Application.SetSystemVariable("CVPORT", NewV.Number)
                            Dim RcV As Zwd.ViewTableRecord = basCADComDotNET.GetViewTableRecord(V1)
                            Dim naP3 As Double = RcV.CenterPoint.X
                            Dim arP3 As Double = RcV.CenterPoint.Y
                            Dim poT2 As New Zwg.Point2d(naP3, arP3)
                            Dim vTblR As Zwd.ObjectId = Nothing
                            Dim ucSTbRc As Zwd.UcsTableRecord = Nothing
                            If pUCSTbl.Has(RcV.Name) Then
                                vTblR = pUCSTbl(RcV.Name)
                                ucSTbRc = CType(ThisTransaction.GetObject(vTblR, Zwd.OpenMode.ForRead), Zwd.UcsTableRecord)
                            End If
                            NewV.UcsPerViewport = True

                            ' Builds the matrix that maps the world axes onto the UCS stored with
                            ' the named view. This UCS becomes the editor's current UCS before the
                            ' view is restored.
                            Dim axer As Zwg.Matrix3d = Zwg.Matrix3d.AlignCoordinateSystem(New Zwg.Point3d(0, 0, 0),
                                                                          New Zwg.Vector3d(1, 0, 0),
                                                                          New Zwg.Vector3d(0, 1, 0),
                                                                          New Zwg.Vector3d(0, 0, 1),
                                                                          RcV.Ucs.Origin,
                                                                          RcV.Ucs.Xaxis,
                                                                          RcV.Ucs.Yaxis,
                                                                          RcV.Ucs.Zaxis)

                            curDocument.Editor.CurrentUserCoordinateSystem = axer
                            curDocument.Editor.SetCurrentView(RcV)
                            ' The layer suffix is the digits of 10/Fac with any separators
                            ' removed. For example, Fac 0.5 gives 20 and the layer name
                            ' "DIM_PS20". With CheckBox3 every DIM* layer is thawed; otherwise
                            ' VPFreezeLayers is called with this name and "DIM_PS".
                            Dim Dlt As Double = 10 / Fac
                            Dim TStr As String = Replace(Dlt.ToString, ".", "")
                            TStr = Replace(TStr, ",", "")
                            Dim nlay As String = "DIM_PS" & TStr
                            If CheckBox3.Checked Then
                                basCADComDotNET.VPThawLayer("DIM*", False)
                            Else
                                Call Common.VPFreezeLayers(nlay, "DIM_PS")
                            End If
                            Dim myDS As String = CStr(Zwa.Application.GetSystemVariable("DIMSTYLE"))
                            ' The current dimension style's layer is thawed only when the style
                            ' name does not start with "dim_ps" (ignoring case). Names shorter
                            ' than six characters are compared whole.
                            Dim SV As String = If(myDS.Length > 6, myDS.Substring(0, 6), myDS)
                            If SV.ToLower <> "dim_ps" Then
                                basCADComDotNET.VPThawLayer(myDS, False)
                            End If
                            If CheckBox1.Checked Then
                                NewV.Locked = True
                            End If
                            ' The editor returns to paper space before the commit, so the form
                            ' leaves the layout as it found it after each viewport.
                            curDocument.Editor.SwitchToPaperSpace()
                            NewV.UpdateDisplay()
                            ThisTransaction.Commit()
                        End If
                    End Using
                End Using
                ' With CheckBox4, cut lines are added using Modus 2, 3 or 4, derived from
                ' DrawSection's 1, 2 or 3.
                If CheckBox4.Checked = True Then
                    If CheckBox5.Checked Then
                        DrawPolygon(P1, P2, 1 + Modus)
                    Else
                        DrawRectang(P1, P2, 1 + Modus)
                    End If
                End If
            Catch eS As Zwr.Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drops z and delegates to the array overload.
    ''' </summary>
    Private Function OrderCoordinates(ByVal P1 As Zwg.Point3d, ByVal P2 As Zwg.Point3d) As ArrayList
        Dim TP1(1), TP2(1) As Double
        TP1(0) = P1.Coordinate(0)
        TP1(1) = P1.Coordinate(1)
        TP2(0) = P2.Coordinate(0)
        TP2(1) = P2.Coordinate(1)
        Return OrderCoordinates(TP1, TP2)
    End Function

    ''' <summary>
    ''' Returns [lower-left, upper-right] as two-element arrays, or Nothing when the width or height
    ''' is zero. Example: (40,10) and (5,30) give (5,10) and (40,30).
    ''' </summary>
    Private Function OrderCoordinates(ByVal P1() As Double, ByVal P2() As Double) As ArrayList
        Dim bRc As New ArrayList(0)
        Dim p1x, p2x, p1y, p2y As Double
        p1x = P1(0)
        p2x = P2(0)
        p1y = P1(1)
        p2y = P2(1)

        Dim Pa, Pe As Double()
        Pa = New Double(1) {}
        Pe = New Double(1) {}
        If p1x < p2x Then
            Pa(0) = p1x
            Pe(0) = p2x
        ElseIf p1x = p2x Then
            Return Nothing
        Else
            Pa(0) = p2x
            Pe(0) = p1x
        End If
        If p1y < p2y Then
            Pa(1) = p1y
            Pe(1) = p2y
        ElseIf p1y = p2y Then
            Return Nothing
        Else
            Pa(1) = p2y
            Pe(1) = p1y
        End If
        bRc.Add(Pa)
        bRc.Add(Pe)
        Return bRc
    End Function
    ''' <summary>
    ''' Returns x, y and z, or Nothing when no point was picked. For a Point3d, comparing with
    ''' Nothing compares with the default value, the origin.
    ''' </summary>
    Private Function GetPt(ByVal txQ As String, Optional ByVal PtFrom As Zwg.Point3d = Nothing) As Double()
        Dim pr As Zwg.Point3d
        Dim picked As Boolean
        If PtFrom = Nothing Then
            pr = basCADComDotNET.GetPointUser(txQ, Nothing, picked)
        Else
            pr = basCADComDotNET.GetPointUser(txQ, PtFrom, picked)
        End If
        If picked Then
            Dim bRc(2) As Double
            bRc(0) = pr.Coordinate(0)
            bRc(1) = pr.Coordinate(1)
            bRc(2) = pr.Coordinate(2)
            Return bRc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Picks the opposite corner relative to PtFrom. It returns Nothing on cancel or on a runtime
    ''' exception, and either case ends ButtonOk's picking loop.
    ''' </summary>
    Private Function GetCorner(ByVal txQ As String, ByVal PtFrom As Zwg.Point3d) As Double()
        Try
            Dim pr As Zwg.Point3d
            Dim picked As Boolean
            pr = basCADComDotNET.GetCornerUCS(txQ, PtFrom, picked)
            If Not picked Then
                Return Nothing
            Else
                Dim bRc(2) As Double

                bRc(0) = pr.Coordinate(0)
                bRc(1) = pr.Coordinate(1)
                bRc(2) = pr.Coordinate(2)
                Return bRc
            End If
        Catch eS As Zwr.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Arr holds corner pairs, so Vc is the number of windows. The layout is zoomed from the first
    ''' window's lower-left to the last window's upper-right; because placement only increases x or
    ''' y, this covers every viewport. Mode 1 marks the first viewport, 3 the last and 2 the middle
    ''' ones; a single window is mode 1.
    ''' </summary>
    Private Sub DrawSection(ByVal Arr As ArrayList, ByVal Varr As ArrayList, ByVal CScale As String)
        Try
            Dim v1Idx, v1End As Integer
            Dim MyMod As Integer
            Dim P01(), P02() As Double
            Dim CurDoc As Zwa.Document = Zwa.Application.DocumentManager.MdiActiveDocument
            If CurDoc Is Nothing Then Exit Sub
            If Varr.Count = 0 Then Exit Sub
            ' The wait cursor is reset in Finally, even when a viewport fails.
            Cursor = Cursors.WaitCursor
            basCADComDotNET.SetActiveLayout(ComboBoxLayout.Text)

            Dim Vc As Integer = CInt(Arr.Count / 2)
            MyMod = 0
            v1End = Arr.Count - 1
            P01 = Arr(0)
            P02 = Arr(v1End)
            Dim kp1, kp2 As Zwg.Point3d
            kp1 = New Zwg.Point3d(P01(0), P01(1), 0)
            kp2 = New Zwg.Point3d(P02(0), P02(1), 0)
            basCADComDotNET.Zoom(kp1, kp2, Nothing, 1)
            Dim P1(), P2() As Double
            For v1Idx = 0 To Vc - 1
                P1 = Arr(v1Idx * 2)
                P2 = Arr(v1Idx * 2 + 1)
                If v1Idx = 0 Then
                    MyMod = 1
                Else
                    If v1Idx = Vc - 1 Then
                        MyMod = 3
                    Else
                        MyMod = 2
                    End If
                End If
                Dim VwID As Zwd.ObjectId = Varr(v1Idx)

                DrawViewport(P1, P2, MyMod, VwID, CScale)
            Next

        Catch eS As Zwr.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ButtonHoriz_Click(sender As System.Object, e As System.EventArgs) Handles ButtonHoriz.Click
        RadioButton1.Checked = True
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        RadioButton2.Checked = True
    End Sub

    Private Sub ToolStripButtonMove_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonMove.Click
        If Not LastSection Is Nothing Then

        End If
    End Sub

    Private Sub ToolStripButtonUndo_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonUndo.Click
        If Not LastSection Is Nothing Then

        End If
    End Sub
    ''' <summary>
    ''' Builds a 4×4 homogeneous translation from "from" to "at". Example: from (1,2,0) to (4,6,0)
    ''' puts 3, 4 and 0 in the last column.
    ''' </summary>
    Private Function TranslateMatrix(ByVal from As Object, ByVal at As Object) As Object
        Dim RcM As Double(,) = New Double(3, 3) {}
        RcM(0, 0) = 1
        RcM(0, 1) = 0
        RcM(0, 2) = 0
        RcM(0, 3) = at(0) - from(0)
        RcM(1, 0) = 0
        RcM(1, 1) = 1
        RcM(1, 2) = 0
        RcM(1, 3) = at(1) - from(1)
        RcM(2, 0) = 0
        RcM(2, 1) = 0
        RcM(2, 2) = 1
        RcM(2, 3) = at(2) - from(2)
        RcM(3, 0) = 0
        RcM(3, 1) = 0
        RcM(3, 2) = 0
        RcM(3, 3) = 1
        Return RcM
    End Function

    ''' <summary>
    ''' Refreshes only the layout list; the scale combo keeps its items and selection.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        AcInit()
        MyDoc = Zwa.Application.DocumentManager.MdiActiveDocument
        If MyDoc Is Nothing Then Exit Sub
        Dim MyCombo As Integer = FillComboLayouts(MyDoc)
        SetCombo(MyCombo)
    End Sub

    ''' <summary>
    ''' Updates Metric and stores the active drawing path, so the polling timer does not treat this
    ''' drawing as new.
    ''' </summary>
    Private Sub AcInit()
        If Zwa.Application.GetSystemVariable("MEASUREMENT") = 0 Then
            Metric = False
        End If
        basInit.AcInit()
        MyDocFullName = basCADComDotNET.GetCurrentDrawingFullname()
    End Sub

    ''' <summary>
    ''' While the palette is docked, KeepFocus is held during the layout drop-down and released when
    ''' it closes; a floating palette is left alone.
    ''' </summary>
    Private Sub ComboBoxLayout_DropDown(sender As System.Object, e As System.EventArgs) Handles ComboBoxLayout.DropDown
        If Not basInit.psAvp.Dock.Equals(Zw.Windows.DockSides.None) Then basInit.psAvp.KeepFocus = True
    End Sub

    Private Sub ComboBoxLayout_DropDownClosed(sender As System.Object, e As System.EventArgs) Handles ComboBoxLayout.DropDownClosed
        If Not basInit.psAvp.Dock.Equals(Zw.Windows.DockSides.None) Then basInit.psAvp.KeepFocus = False
    End Sub

    ''' <summary>
    ''' Same focus handling as the layout combo, for the scale list.
    ''' </summary>
    Private Sub ComboBoxMst_DropDown(sender As System.Object, e As System.EventArgs) Handles ComboBoxMst.DropDown
        If Not basInit.psAvp.Dock.Equals(Zw.Windows.DockSides.None) Then basInit.psAvp.KeepFocus = True
    End Sub

    Private Sub ComboBoxMst_DropDownClosed(sender As System.Object, e As System.EventArgs) Handles ComboBoxMst.DropDownClosed
        If Not basInit.psAvp.Dock.Equals(Zw.Windows.DockSides.None) Then basInit.psAvp.KeepFocus = False
    End Sub
End Class
