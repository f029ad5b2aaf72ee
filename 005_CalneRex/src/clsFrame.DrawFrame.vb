' Draws window or door frames in the CAD drawing from this control. The Draw button either runs a
' generated script for a new frame or applies layer-based profile parameters to polylines the user
' selects. The two pick handlers share state with DrawFrame1 through the corner P1, its last-drawn
' copy P1b, the boundary Bound1 and the flag boxes txtPoint1 and txtPoint2. txtOffset_LostFocus
' recalculates P1 and the size fields from Bound1. Document event handlers are stopped around CAD
' work and restored in Finally blocks. GetXmlRecordset loads or builds the one-table DataSet
' RsXml, and FillXmlRecordset copies the form's current state into its row.
Partial Public Class clsFrame
    Inherits UserControl

#Region "Eigenschaften"

#End Region

#Region "Hauptprogramm"
    '********************************************************************************************************************************************
    ' Zeichnen

    Private Sub btDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDraw.Click
        ' Tab 0 draws a new frame from the stored corner and size fields. Any other tab works on
        ' polylines the user selects.
        If TabControl1.SelectedIndex = 0 Then
            DrawFrame1()
        Else
            DrawFrame2()
        End If
    End Sub

    ''' <summary>
    ''' Saves the size defaults when the corner was picked directly, asks before drawing twice at
    ''' the same corner, and runs the generated script. It then deletes the temporary drawings and
    ''' the boundary.
    ''' </summary>
    Private Sub DrawFrame1()

        Dim ok As Boolean
        Dim Frame As String
        Dim File As IO.FileInfo
        Dim NameFi As String
        Dim j As Integer

        ' txtPoint1 is "1" only after btnGetPoint. btnGetPoint2 sets it to "0", so sizes taken
        ' from a boundary are not stored as registry defaults.
        If Me.txtPoint1.Text = "1" Then
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite", txtBreite.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe", txtHoehe.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH", txtTeilungH.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV", txtTeilungV.Text)
        End If

        ' P1b holds the corner of the last drawn frame. An exact match of X, Y and Z means the new
        ' frame would land on the previous one, so the user must confirm.
        If P1b(0) = P1(0) And P1b(1) = P1(1) And P1b(2) = P1(2) Then
            If MsgBox(txSamePoint, vbQuestion Or vbYesNo, txTelvovanFrame) = vbNo Then
                Me.BringToFront()
                Exit Sub
            End If

        End If
        ' The corner is recorded before the script runs, so the next click detects a repeat even
        ' if this run fails.
        P1b(0) = P1(0)
        P1b(1) = P1(1)
        P1b(2) = P1(2)

        AcadInit()
        ' The script is sent only when ok compares equal to 0, that is, when it is False after
        ' CreateScript returns.
        ok = True
        Try
            ' Stopping the handlers keeps the control's own document event reactions from firing
            ' while the script changes the drawing. The Finally block always turns them back on.
            cev.StopDocumentHandlers()

            CreateScript(ok)
            If (ok = 0) Then
                ' With FILEDIA at 0, SCRIPT reads the file name from the command line instead of
                ' opening a file dialog. It is set back to 1 afterwards.
                Common.Acad.ActiveDocument.SetVariable("FILEDIA", 0)
                If Common.xCAD = "acad" Then
                    ' The path is quoted so spaces in it do not end the command input.
                    Common.Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" + File1 + """" & vbCr)
                Else
                    ' Other hosts get the path unquoted and without its extension. For example,
                    ' "C:\t\frame.scr" loses its four-character ".scr" and becomes "C:\t\frame".
                    File = New IO.FileInfo(File1)
                    NameFi = File.Extension
                    Frame = Mid(File1, 1, (File1.Length - NameFi.Length))
                    Common.Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & Frame & vbCr)
                End If
                Common.Acad.ActiveDocument.SetVariable("FILEDIA", 1)
            End If

            If Not DwgFiles Is Nothing Then 'Temporären Dateien löschen
                ' The loop ends at Length - 2, so the last entry of DwgFiles is not deleted here.
                For j = 0 To DwgFiles.Length - 2
                    If IO.File.Exists(DwgFiles(j)) Then
                        IO.File.Delete(DwgFiles(j))
                    End If
                Next
            End If


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            cev.AddDocumentHandlers()
        End Try

        ' This runs after every attempt, whether or not the script ran. Removing the boundary and
        ' disabling the offset box means a new boundary pick is needed before the offset can
        ' change again.
        DwgFiles = Nothing
        If Not Bound1 Is Nothing Then
            Bound1.Delete()
            Bound1 = Nothing
            txtOffset.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Lets the user select objects on screen. Each polyline whose layer matches one of six layer
    ''' boxes gets that layer's block of entries from Par, and these are passed with the polyline to
    ''' TelvovanProfil2.
    ''' </summary>
    Private Sub DrawFrame2()

        Dim SS As ZWCAD.ZcadSelectionSet
        Dim entities() As ZWCAD.ZcadEntity
        Dim actDoc As Object
        Dim i As Integer
        Dim j As Integer
        Dim Lay As String
        Dim IL As Integer
        Dim A As Integer
        Dim B As Integer
        Dim P As Integer
        Dim TopName As String
        Dim Top_Param As String
        Dim P1 As String
        Dim OLk1 As String
        Dim ORk1 As String
        Dim URk1 As String
        Dim MRk1 As String
        Dim MLk1 As String
        Dim MMk1 As String
        Dim OMk1 As String
        Dim UMk1 As String
        Dim Offh As String
        Dim Offv As String
        Dim Offs As String


        Try
            cev.StopDocumentHandlers()

            AcadInit()

            Dim curEntity As ZWCAD.ZcadEntity = Nothing
            actDoc = Common.Acad.ActiveDocument
            ' Selection set names must be unique in a document, so the current time is appended to
            ' avoid a clash with an earlier set.
            SS = actDoc.SelectionSets.Add("Frm" & Now.ToString)
            AcFocus()
            SS.SelectOnScreen()

            Read_ParamLay()

            ' With an empty selection, count is -1 and ReDim gives an empty array, so neither loop
            ' runs.
            Dim count As Integer = SS.Count - 1
            ReDim entities(count)
            For i = 0 To SS.Count - 1
                entities(i) = SS(i)
            Next

            For j = 0 To entities.Count - 1

                curEntity = entities(j)
                ' Only lightweight and classic polylines are processed; every other selected
                ' entity is skipped.
                If curEntity.ObjectName = "AcDbLightWeightPolyline" Or curEntity.ObjectName = "AcDbPolyline" Then
                    Lay = curEntity.Layer
                    IL = -1
                    ' The first matching box wins, so if two boxes hold the same layer the lower
                    ' index is used. IL stays -1 when none match, and the polyline is skipped.
                    If TextBoxLay1.Text = Lay Then
                        IL = 0
                    ElseIf TextBoxLay2.Text = Lay Then
                        IL = 1
                    ElseIf TextBoxLay3.Text = Lay Then
                        IL = 2
                    ElseIf TextBoxLay4.Text = Lay Then
                        IL = 3
                    ElseIf TextBoxLay5.Text = Lay Then
                        IL = 4
                    ElseIf TextBoxLay6.Text = Lay Then
                        IL = 5
                    End If

                    If IL > -1 Then
                        A = 0
                        B = 1
                        ' Each layer owns 18 consecutive entries in Par, and offsets 1 to 18 of
                        ' its block are read. For example, the third box gives IL 2 and P 36, so
                        ' TopName is Par(38) and Top_Param is Par(54).
                        P = IL * 18
                        TopName = Par(P + 2)
                        Top_Param = Par(P + 18)
                        ' Decimal commas are replaced by points so the profile routine receives
                        ' point-separated numbers whatever separator was stored.
                        OLk1 = Replace(Par(P + 17), ",", ".")
                        Offs = Replace(Par(P + 6), ",", ".")
                        UMk1 = Replace(Par(P + 5), ",", ".")
                        MRk1 = Replace(Par(P + 9), ",", ".")
                        MLk1 = Replace(Par(P + 8), ",", ".")
                        OMk1 = Replace(Par(P + 10), ",", ".")
                        ' The string is converted to Integer when assigned to A. B stays fixed at
                        ' 1 for every polyline.
                        A = Replace(Par(P + 1), ",", ".")
                        P1 = Par(P + 3)

                        ORk1 = Replace(Par(P + 12), ",", ".")
                        URk1 = Replace(Par(P + 13), ",", ".")
                        MMk1 = Replace(Par(P + 14), ",", ".")
                        Offv = Replace(Par(P + 15), ",", ".")
                        Offh = Replace(Par(P + 16), ",", ".")

                        ' The matched polyline itself is passed as curEntity, together with its
                        ' layer's parameters.
                        TelvovanProfil.TelvovanProfil2(TopName, Top_Param, OLk1, Offs, UMk1, MRk1, MLk1, OMk1, A, B, P1, "0", "0", "0", ORk1, URk1, MMk1, Offv, Offh, Nothing, Nothing, curEntity, Nothing, True)

                    End If

                End If

            Next

            SS.Delete()

            ' Exit Sub inside Try still runs Finally, so the document handlers are restored. Any
            ' exception is reported and the selection set is deleted.
            Exit Sub

        Catch ae As Exception
            ' The selection set is also deleted on failure, because the normal-path delete was
            ' skipped.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            If Not SS Is Nothing Then
                SS.Delete()
            End If
        Finally
            cev.AddDocumentHandlers()
        End Try

    End Sub
    ''' <summary>
    ''' Asks for a point with the corner prompt and stores it in P1. It then switches to direct-size
    ''' mode: width and height become editable, the offset box is hidden, and the flags are set to 1
    ''' and 0.
    ''' </summary>
    Private Sub btnGetPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetPoint.Click

        Try

            AcadInit()
            AcFocus()

            Dim P As Object = Nothing
            ' GetPoint returns an X, Y, Z array. Cancelling the prompt raises an exception, which
            ' the Catch reports before re-checking the buttons.
            P = AcDoc.Utility.GetPoint(, txCornerLeft & " ")

            P1(0) = P(0)
            P1(1) = P(1)
            P1(2) = P(2)

            Me.txtBreite.Enabled = True
            Me.txtHoehe.Enabled = True
            Me.lblOffset.Visible = False
            Me.txtOffset.Visible = False
            Me.txtPoint1.Text = "1"
            Me.txtPoint2.Text = "0"
            Check_BtnOk()

        Catch aE As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTelvovanFrame)
            Check_BtnOk()
        End Try
        ' This runs whether or not the pick succeeded.
        btnToggle_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' The checkbox state is kept in the current user's registry as "1" or "0".
    ''' </summary>
    Private Sub ChkClose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkClose.CheckedChanged
        If ChkClose.Checked Then
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close", "1")
        Else
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close", "0")
        End If
    End Sub

    ''' <summary>
    ''' Switches to boundary mode. Here the frame size comes from a boundary created through
    ''' DrawBoundaryCom, enlarged or shrunk by the offset.
    ''' </summary>
    Private Sub btnGetPoint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetPoint2.Click

        ' This default offset of 30 drawing units is written into the offset box before the first
        ' measurement.
        Dim SmallBoundary As Double = 30
        Dim CornerMax As Object = Nothing
        Dim CornerMin As Object = Nothing
        Dim Corners As Object = Nothing

        Me.txtBreite.Enabled = False
        Me.txtHoehe.Enabled = False
        Me.lblOffset.Visible = True
        Me.txtOffset.Visible = True
        Me.txtOffset.Enabled = True
        Me.txtOffset.Text = SmallBoundary.ToString

        ' The boundary of an earlier pick is replaced, so it is removed from the drawing first.
        If Me.Bound1 IsNot Nothing Then Me.Bound1.Delete()
        Me.Bound1 = DrawBoundaryCom()

        ' If no boundary is created, the offset box stays visible, but the flags and divisions
        ' keep their earlier values.
        If Me.Bound1 Is Nothing Then
            MsgBox(txNoBoundary, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Boundary-derived frames start with one division in each direction.
        Me.txtTeilungH.Text = "1"
        Me.txtTeilungV.Text = "1"
        ' Called directly so P1, width and height are computed from the new boundary with the
        ' default offset.
        Me.txtOffset_LostFocus(Nothing, Nothing)
        Me.Show()
        Me.txtPoint2.Text = "1"
        Me.txtPoint1.Text = "0"
        Check_BtnOk()
        btnToggle_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Offsets the boundary by the entered distance and measures the bounding box of the copy. The
    ''' lower-left corner becomes P1 and the extents become width and height. For example, a 1000 by
    ''' 500 rectangle offset outward by 30 gives 1060 by 560.
    ''' </summary>
    Private Sub txtOffset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffset.LostFocus

        Dim OffSet As Double
        Dim CornerMax As Object = Nothing
        Dim CornerMin As Object = Nothing
        Dim Corners As Object = Nothing

        Try
            OffSet = Convert.ToDouble(Me.txtOffset.Text)
            ' Offset returns an array of new objects. Only the first is measured, and it is
            ' deleted at once so the temporary copy does not stay in the drawing.
            Dim a As Object = Bound1.Offset(OffSet)
            a(0).GetBoundingBox(CornerMin, CornerMax)
            a(0).Delete()

            Corners = CornerMin
            P1(0) = Corners(0)
            P1(1) = Corners(1)
            P1(2) = Corners(2)
            Me.txtBreite.Text = (CornerMax(0) - CornerMin(0)).ToString
            Me.txtHoehe.Text = (CornerMax(1) - CornerMin(1)).ToString
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            ' Non-numeric text, or no boundary, lands here and disables Draw. This method does not
            ' enable it again.
            Me.btDraw.Enabled = False
        End Try

    End Sub

    '********************************************************************************************************************************************
    ' Fenster Rahmen
    '********************************************************************************************************************************************
    '********************************************************************************************************************************************
    Private Sub lblTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Whiped_Out decides whether the title click runs the toggle handler.
        If Whiped_Out = False Then
            btnToggle_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub lblTitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' The temporary boundary is removed from the drawing when the control closes.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Bound1 IsNot Nothing Then
            Bound1.Delete()
        End If
    End Sub

    Public Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Saves the size defaults under the same condition as DrawFrame1, writes the script, and hands
    ''' its path to the macro command through USERS5. USERR1 1.1 marks this request, while
    ''' btnScriptGet sends 1.2.
    ''' </summary>
    Private Sub btnScriptSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScriptSave.Click
        If Me.txtPoint1.Text = "1" Then
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite", txtBreite.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe", txtHoehe.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH", txtTeilungH.Text)
            basRegistry.set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV", txtTeilungV.Text)
        End If
        btnToggle_Click(Nothing, Nothing)
        CreateScript(0)
        ' An empty File1 after CreateScript means there is no script path to hand over, so nothing
        ' is sent.
        If Not File1 = "" Then
            AcadActivate()
            ' GetObject attaches to the already running CAD application instead of starting a new
            ' one.
            Acad = GetObject(, "ZwCAD+.Application")
            AcDoc = Acad.ActiveDocument
            AcDoc.SetVariable("USERS5", File1)
            AcDoc.SetVariable("USERR1", 1.1)
            AcDoc.SendCommand("telvovan_macromanager ")
        End If
    End Sub

    Private Sub btnScriptGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScriptGet.Click
        AcadActivate()
        Acad = GetObject(, "ZwCAD+.Application")
        AcDoc = Acad.ActiveDocument
        AcDoc.SetVariable("USERR1", 1.2)
        AcDoc.SendCommand("telvovan_macromanager ")
    End Sub

    ''' <summary>
    ''' Empties the Frame table, then either loads XmlFile into RsXml and returns, or defines the
    ''' columns itself. XmlFile is ByRef, so a caller's path to a missing file comes back as "".
    ''' </summary>
    Private Sub GetXmlRecordset(Optional ByRef XmlFile As String = "")
        If RsXml.Tables.Count > 0 Then
            If RsXml.Tables("Frame").Rows.Count > 0 Then
                RsXml.Tables("Frame").Rows(0).Delete()
            End If
            RsXml.Tables("Frame").Clear()

        End If
        If XmlFile <> "" Then
            If IO.File.Exists(XmlFile) Then
                RsXml.ReadXml(XmlFile)
                Exit Sub
            Else
                XmlFile = ""
            End If
        End If

        If RsXml.Tables.Count = 0 Then
            RsXml.Tables.Add(New Data.DataTable("Frame"))
        End If

        ' These column names and types define the record that FillXmlRecordset writes. A table
        ' loaded from a file takes its schema from the file instead.
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("ID", GetType(Integer)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Supplier", GetType(Integer)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("System", GetType(Integer)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Dimension", GetType(Boolean)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Axis", GetType(Boolean)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("View", GetType(Boolean)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("P1x", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("P1y", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("txtP1", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("txtP2", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Width", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("SecH", GetType(Integer)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Height", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("SecV", GetType(Integer)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("TopName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("TopParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("LeftName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("LeftParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("RightName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("RightParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("BottomName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("BottomParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("HName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("HParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("VName", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("VParams", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("ChkKlinkung", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Olk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Ulk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Ork", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Urk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Mlk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Mrk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Mmk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Omk", GetType(String)))
        RsXml.Tables("Frame").Columns.Add(New Data.DataColumn("Umk", GetType(String)))

        ' New rows are numbered from 1 in the ID column.
        RsXml.Tables("Frame").Columns("ID").AutoIncrement = True
        RsXml.Tables("Frame").Columns("ID").AutoIncrementSeed = 1

    End Sub

    ''' <summary>
    ''' Writes the form's current state into the first row of the Frame table, replacing the earlier
    ''' row.
    ''' </summary>
    Private Sub FillXmlRecordset()
        Dim r As Data.DataRow
        If RsXml.Tables("Frame").Rows.Count > 0 Then
            RsXml.Tables("Frame").Rows(0).Delete()
        End If
        RsXml.Tables("Frame").Rows.Add()
        r = RsXml.Tables("Frame").Rows(0)
        r("Supplier") = Category
        r("System") = SubCategory
        ' CheckState is stored in a Boolean column, so any checked state counts as True.
        r("Dimension") = chkDimensions.CheckState
        r("Axis") = RadioButton1.Checked
        r("View") = RadioButton2.Checked

        r("P1x") = P1(0)
        r("P1y") = P1(1)

        r("txtP1") = Me.txtPoint1.Text
        r("txtP2") = Me.txtPoint2.Text

        ' Convert uses the current culture and throws on empty or non-numeric text. Nothing here
        ' catches that, so callers see the exception.
        r("Width") = Convert.ToDouble(txtBreite.Text)
        r("SecH") = Convert.ToInt16(txtTeilungH.Text)
        r("Height") = Convert.ToDouble(Me.txtHoehe.Text)
        r("SecV") = Convert.ToInt16(Me.txtTeilungV.Text)

        r("TopName") = Me.txtOb1.Text
        r("TopParams") = Me.txtOb2.Text
        r("LeftName") = Me.txtLi1.Text
        r("LeftParams") = Me.txtLi2.Text
        r("RightName") = Me.txtRe1.Text
        r("RightParams") = Me.txtRe2.Text
        r("BottomName") = Me.txtUn1.Text
        r("BottomParams") = Me.txtUn2.Text

        r("HName") = Me.txtHo1.Text
        r("HParams") = Me.txtHo2.Text
        r("VName") = Me.txtVe1.Text
        r("VParams") = Me.txtVe2.Text

        ' The column is typed String, so the checkbox is saved as "1" or "0" text.
        If Me.chkKlinkung.Checked Then
            r("ChkKlinkung") = "1"
        Else
            r("ChkKlinkung") = "0"
        End If
        ' The corner values OLk to UMk are stored through ToString in their String columns.
        r("Olk") = OLk.ToString
        r("Ulk") = ULk.ToString
        r("Ork") = ORk.ToString
        r("Urk") = URk.ToString
        r("Mlk") = MLk.ToString
        r("Mrk") = MRk.ToString
        r("Mmk") = MMk.ToString
        r("Omk") = OMk.ToString
        r("Umk") = UMk.ToString

    End Sub

#End Region

End Class
