' Handles the frame dialog's actions: drawing a frame from a corner point with typed width and
' height, or turning selected polylines on configured layers into profiles, picking a corner or a
' boundary, and handing a generated script to the CAD application. State is shared through fields.
' P1 holds the lower-left corner, set either by a point pick or by offsetting the boundary. P1b
' remembers the corner last drawn so that a repeat can be confirmed. Bound1 holds the picked
' boundary entity until drawing removes it. Each drawing routine calls cev.StopDocumentHandlers
' before its work and cev.AddDocumentHandlers in a Finally, so the second call runs even on error.
' GetXmlRecordset loads or builds the Frame table in RsXml, and FillXmlRecordset writes the
' dialog's current values into it.
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

#Region "Buttons"

    ''' <summary>
    ''' Tab index 0 draws the corner-and-size frame; any other tab runs the layer-driven polyline
    ''' conversion.
    ''' </summary>
    Private Sub btDraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDraw.Click
        If TabControl1.SelectedIndex = 0 Then
            DrawFrame1()
        Else
            DrawFrame2()
        End If
    End Sub

    Private Sub DrawFrame1()
        Dim SamePoint As Boolean, ext As String
        Dim delP1b As Boolean
        Dim fiP As System.IO.FileInfo
        Dim nam As String

        ' txtPoint1 is "1" only after a point pick, so sizes derived from a boundary offset are
        ' not written to the current user's registry.
        If Me.txtPoint1.Text = "1" Then
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") = Me.txtBreite.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") = Me.txtHoehe.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") = Me.txtTeilungH.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") = Me.txtTeilungV.Text
        End If

        ' All three coordinates must match. For example, pressing Draw twice after one pick at
        ' (0,0,0) gives True and asks the user; answering No returns before P1b is touched.
        SamePoint = (P1b(0) = P1(0) And _
                     P1b(1) = P1(1) And _
                     P1b(2) = P1(2))
        If SamePoint Then
            If MsgBox(Me.txSamePoint, vbQuestion + vbYesNo, txTelvovanFrame) = vbNo Then
                Me.BringToFront()
                Exit Sub
            End If
        End If
        ' P1b is updated only after the draw is confirmed, so the next call compares against the
        ' corner actually drawn.
        P1b(0) = P1(0)
        P1b(1) = P1(1)
        P1b(2) = P1(2)

        AcadInit()
        ' delP1b starts True and is passed to CreateScript; the script is run only when it is
        ' False after that call.
        delP1b = True
        Try
            cev.StopDocumentHandlers()
            CreateScript(delP1b)
            If Not delP1b Then
                ' FILEDIA 0 makes SCRIPT read its file name from the command line instead of a
                ' dialog; it is set back to 1 after the command is sent.
                Acad.ActiveDocument.SetVariable("FILEDIA", 0)
                ' The "acad" host gets the full path in quotes. Other hosts get the path without
                ' its extension and unquoted; for example "x\frame.scr" gives ext ".scr" and nam
                ' "x\frame".
                If xCAD = "acad" Then
                    Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & File1 & """" & vbCr)
                Else
                    fiP = New System.IO.FileInfo(File1)
                    ext = fiP.Extension
                    nam = Mid(File1, 1, File1.Length - ext.Length)
                    Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & nam & vbCr)
                End If
                Acad.ActiveDocument.SetVariable("FILEDIA", 1)
            End If
        Catch ex As Exception
            ' The handlers are still re-added by the Finally block after the message.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            cev.AddDocumentHandlers()
        End Try
        ' Once drawn, a boundary from btnGetPoint2 is removed from the drawing and the offset box
        ' is disabled, since there is nothing left to offset.
        If Not Bound1 Is Nothing Then
            Bound1.Delete()
            Bound1 = Nothing
            txtOffset.Enabled = False
        End If
        If Me.ChkClose.Checked Then
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick entities on screen. For every selected polyline whose layer matches one
    ''' of the six layer boxes, it reads that layer's block of 18 entries from Par and calls
    ''' TelvovanProfil2 with the polyline.
    ''' </summary>
    Private Sub DrawFrame2()
        Dim i As Integer
        Dim e1 As BricscadDb.AcadEntity()
        Dim s1 As BricscadApp.AcadSelectionSet
        Dim oSelectionSet As Object

        Dim ent1 As BricscadDb.AcadEntity
        Dim count As Integer

        Dim [Type] As Integer 'Siehe Par.TxT
        Dim D1 As Integer
        Dim LayerP As String
        Dim LayPos As Integer
        Dim ParpType As Integer
        Dim Par0 As String
        Dim Par5 As String
        Dim Par6 As String
        Dim Par7 As String
        Dim Par8 As String
        Dim Par9 As String
        Dim Par10 As String
        Dim Par11 As String
        Dim Par12 As String
        Dim Par14 As String
        Dim Par15 As String
        Dim Par16 As String
        Dim Par17 As String
        Dim Par18 As String

        Try
            cev.StopDocumentHandlers()
            AcadInit()
            ent1 = Nothing

            oSelectionSet = Acad.ActiveDocument
            ' Now.ToString puts the time into the set name, so repeated calls do not add a name
            ' already present in the document's SelectionSets.
            s1 = oSelectionSet.SelectionSets.Add("Frm" & Now.ToString)
            AcFocus()
            s1.SelectOnScreen()
            'Aktualisiere Layer-Parameter
            Read_ParamLay()
            ' The selection is copied into an array before processing. An empty selection gives
            ' ReDim e1(-1), an empty array, so the loop body never runs.
            ReDim e1(s1.Count - 1)
            For i = 0 To s1.Count - 1
                e1(i) = s1(i)
            Next

            For count = 0 To e1.Count - 1

                ent1 = e1(count)
                ' Only lightweight and classic polylines are processed; every other entity type is
                ' skipped.
                If ent1.ObjectName = "AcDbLightWeightPolyline" Or ent1.ObjectName = "AcDbPolyline" Then

                    LayerP = ent1.Layer
                    LayPos = -1
                    ' The first matching box wins, so a layer typed into two boxes uses the lower
                    ' index. LayPos stays -1 when the layer is in none of them.
                    If TextBoxLay1.Text = LayerP Then
                        LayPos = 0
                    ElseIf TextBoxLay2.Text = LayerP Then
                        LayPos = 1
                    ElseIf TextBoxLay3.Text = LayerP Then
                        LayPos = 2
                    ElseIf TextBoxLay4.Text = LayerP Then
                        LayPos = 3
                    ElseIf TextBoxLay5.Text = LayerP Then
                        LayPos = 4
                    ElseIf TextBoxLay6.Text = LayerP Then
                        LayPos = 5
                    End If
                    If LayPos > -1 Then 'Layer gefunden
                        ParpType = 0
                        D1 = 1
                        ' Each layer owns 18 consecutive Par entries at offsets 1 to 18. For
                        ' example, the third box (LayPos 2) gives Type 36 and reads Par(37) to
                        ' Par(54). Offsets 4, 7 and 11 are not read here.
                        [Type] = LayPos * 18
                        Par18 = Par([Type] + 2)
                        Par15 = Par([Type] + 18)
                        ' Decimal commas become points before the values are passed on, so "2,5"
                        ' becomes "2.5". Par18, Par15 and Par0 are passed as stored.
                        Par14 = Replace(Par([Type] + 17), ",", ".")
                        Par17 = Replace(Par([Type] + 6), ",", ".")
                        Par16 = Replace(Par([Type] + 5), ",", ".")
                        Par11 = Replace(Par([Type] + 9), ",", ".")
                        Par10 = Replace(Par([Type] + 8), ",", ".")
                        Par12 = Replace(Par([Type] + 10), ",", ".")
                        ParpType = CInt(Replace(Par([Type] + 1), ",", "."))
                        Par0 = Par([Type] + 3)
                        Par7 = Replace(Par([Type] + 12), ",", ".")
                        Par8 = Replace(Par([Type] + 13), ",", ".")
                        Par9 = Replace(Par([Type] + 14), ",", ".")
                        Par5 = Replace(Par([Type] + 15), ",", ".")
                        Par6 = Replace(Par([Type] + 16), ",", ".")
                        ' D1 is always 1 and the three "0" strings are fixed. The selected
                        ' polyline goes in as ent1, and the final argument is True.
                        TelvovanProfil2(Par18, _
                                Par15, _
                                Par14, _
                                Par17, _
                                Par16, _
                                Par11, _
                                Par10, _
                                Par12, _
                                ParpType, _
                                D1, _
                                Par0, "0", "0", "0", _
                                Par7, Par8, Par9, _
                                Par5, Par6, Nothing, Nothing, ent1, Nothing, True)

                    End If

                End If
            Next
            ' The set is deleted after the loop. On an error the Catch block tries the same
            ' deletion and ignores any failure of it.
            s1.Delete()
            s1 = Nothing
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            ' s1 is still Nothing if the failure came before SelectionSets.Add returned.
            If Not s1 Is Nothing Then
                Try
                    s1.Delete()
                Catch ex2 As Exception
                End Try
            End If
        Finally
            cev.AddDocumentHandlers()
        End Try

    End Sub

    ''' <summary>
    ''' Prompts for the corner with txCornerLeft and stores it in P1. Width and height become
    ''' editable again and the offset controls are hidden. txtPoint1 "1" with txtPoint2 "0" marks
    ''' corner mode for DrawFrame1, btnScriptSave and FillXmlRecordset. Cancelling the prompt raises
    ''' an exception, which shows the message, and Check_BtnOk runs on both paths.
    ''' </summary>
    Private Sub btnGetPoint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetPoint.Click
        Dim Ep1 As Object
        Try
            AcadInit()
            AcFocus()
            Ep1 = Nothing
            Ep1 = AcDoc.Utility.GetPoint(, Me.txCornerLeft & " ")
            P1(0) = Ep1(0)
            P1(1) = Ep1(1)
            P1(2) = Ep1(2)
            txtBreite.Enabled = True
            txtHoehe.Enabled = True
            lblOffset.Visible = False
            txtOffset.Visible = False
            txtPoint1.Text = "1"
            txtPoint2.Text = "0"
            Check_BtnOk()
        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly + vbSystemModal, txTelvovanFrame)
            Check_BtnOk()
        End Try
    End Sub

    Private Sub ChkClose_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkClose.CheckedChanged
        If ChkClose.Checked Then
            ' The check state is kept under the Close value as "1" or "0".
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "1"
        Else
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "0"
        End If
    End Sub

    ''' <summary>
    ''' Switches to boundary mode: width and height are locked and come from the boundary plus an
    ''' offset, which starts at 30.
    ''' </summary>
    Private Sub btnGetPoint2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetPoint2.Click
        Dim P1A As Object = Nothing
        Dim P As Object = Nothing
        Dim M As Object = Nothing
        Dim Offset As Double
        Offset = 30


        txtBreite.Enabled = False
        txtHoehe.Enabled = False
        lblOffset.Visible = True
        txtOffset.Visible = True

        txtOffset.Enabled = True
        txtOffset.Text = Offset.ToString

        ' Width and height are already locked at this point, so an empty boundary leaves them
        ' disabled. The boundary of an earlier pick is removed from the drawing first.
        If Not Bound1 Is Nothing Then Bound1.Delete()
        Bound1 = DrawBoundaryCom()
        If Bound1 Is Nothing Then
            MsgBox(Me.txNoBoundary, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Divisions are reset to one in each direction for a boundary frame.
        Me.txtTeilungH.Text = "1"
        Me.txtTeilungV.Text = "1"
        ' Called directly so that P1 and the sizes are computed at once from the default offset,
        ' without waiting for the box to lose focus.
        txtOffset_LostFocus(Nothing, Nothing)
        Me.Show()

        ' These flags reverse those set by btnGetPoint, so DrawFrame1 skips the registry save for
        ' boundary-derived sizes.
        txtPoint2.Text = "1"
        txtPoint1.Text = "0"
        Check_BtnOk()
        btnToggle_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Offsets Bound1 by the typed distance and measures the bounding box of the first resulting
    ''' entity, then deletes that temporary copy. For example, a boundary spanning 0..100 by 0..50
    ''' offset 30 outward gives (-30,-30) to (130,80): P1 becomes (-30,-30), width 160 and height
    ''' 110.
    ''' </summary>
    Private Sub txtOffset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOffset.LostFocus
        Dim p As Object
        Dim dOffset As Double
        Dim PMin As Object = Nothing
        Dim PMax As Object = Nothing
        Try
            dOffset = Convert.ToDouble(Me.txtOffset.Text)
            p = Bound1.Offset(dOffset)
            p(0).GetBoundingBox(PMin, PMax)
            p(0).Delete()
            P1(0) = PMin(0)
            P1(1) = PMin(1)
            P1(2) = PMin(2)
            Me.txtBreite.Text = (PMax(0) - PMin(0)).ToString
            Me.txtHoehe.Text = (PMax(1) - PMin(1)).ToString
        Catch ex As Exception
            ' Non-numeric text or a missing boundary ends up here, and Draw is disabled until a
            ' later pick or offset succeeds.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            btDraw.Enabled = False
        End Try
    End Sub

    Private Sub lblTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Whiped_Out Then
            btnToggle_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lblTitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Wenn Rechteck noch gelöscht werden soll:
        If Not Bound1 Is Nothing Then Bound1.Delete()
    End Sub

    Public Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Stores the same registry values as DrawFrame1 in corner mode, then writes the script without
    ''' running it.
    ''' </summary>
    Private Sub btnScriptSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScriptSave.Click
        'Save AcadScript 
        If Me.txtPoint1.Text = "1" Then
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") = Me.txtBreite.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") = Me.txtHoehe.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") = Me.txtTeilungH.Text
            basRegistry.Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") = Me.txtTeilungV.Text
        End If
        btnToggle_Click(Nothing, Nothing)
        CreateScript(False)
        ' The script path goes to USERS5 and the value 1.1 to USERR1. btnScriptGet sends the same
        ' command with 1.2 instead.
        If File1 <> "" Then
            'Start telvovan_macromanager.
            AcadActivate()
            ' GetObject attaches to the running application and rebinds the shared Acad and AcDoc
            ' fields.
            Acad = GetObject(, "BricscadApp.AcadApplication")
            AcDoc = Acad.ActiveDocument
            AcDoc.SetVariable("USERS5", File1)
            AcDoc.SetVariable("USERR1", 1.1)
            AcDoc.SendCommand("telvovan_macromanager ")
        End If
    End Sub

    Private Sub btnScriptGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScriptGet.Click
        AcadActivate()
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        AcDoc.SetVariable("USERR1", 1.2)
        AcDoc.SendCommand("telvovan_macromanager ")
    End Sub

#End Region

#Region "XML-Recordset"

    ''' <summary>
    ''' Empties the Frame table, then reads XmlFile if that file exists. XmlFile is ByRef and is set
    ''' to "" when the file is missing, which the caller sees. After a successful read the method
    ''' returns without touching the schema. Otherwise it creates the Frame table and its columns if
    ''' they are absent.
    ''' </summary>
    Private Sub GetXmlRecordset(Optional ByRef XmlFile As String = "")
        If RsXml.Tables.Count > 0 Then
            If RsXml.Tables("Frame").Rows.Count > 0 Then
                RsXml.Tables("Frame").Rows(0).Delete()
            End If
            RsXml.Tables("Frame").Clear()
        End If
        ' This loop runs at most once: either the file is read and the loop exits, or the name is
        ' cleared, which ends it.
        Do While XmlFile <> ""
            If System.IO.File.Exists(XmlFile) Then
                RsXml.ReadXml(XmlFile)
                Exit Do
            Else
                XmlFile = ""
            End If
        Loop
        If XmlFile <> "" Then Exit Sub
        If RsXml.Tables.Count = 0 Then
            RsXml.Tables.Add(New System.Data.DataTable("Frame"))
        End If
        ' The presence of the ID column shows that the schema is already built. Without this check
        ' a second call would add columns with duplicate names, which DataColumnCollection
        ' rejects.
        If RsXml.Tables("Frame").Columns.Contains("ID") Then Exit Sub
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("ID", GetType(System.Int32)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Supplier", GetType(System.Int32)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("System", GetType(System.Int32)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Dimension", GetType(System.Boolean)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Axis", GetType(System.Boolean)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("View", GetType(System.Boolean)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("P1x", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("P1y", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("txtP1", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("txtP2", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Width", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("SecH", GetType(System.Int32)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Height", GetType(System.Double)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("SecV", GetType(System.Int32)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("TopName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("TopParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("LeftName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("LeftParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("RightName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("RightParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("BottomName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("BottomParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("HName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("HParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("VName", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("VParams", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("ChkKlinkung", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Olk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Ulk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Ork", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Urk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Mlk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Mrk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Mmk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Omk", GetType(System.String)))
        RsXml.Tables("Frame").Columns.Add(New System.Data.DataColumn("Umk", GetType(System.String)))
        ' ID numbers rows automatically, starting at 1.
        RsXml.Tables("Frame").Columns("ID").AutoIncrement = True
        RsXml.Tables("Frame").Columns("ID").AutoIncrementSeed = 1
    End Sub

    ''' <summary>
    ''' Deletes the current first row of Frame and adds a new one holding the dialog's state:
    ''' category, options, corner, sizes, division counts, profile names and parameters, and the
    ''' corner values.
    ''' </summary>
    Private Sub FillXmlRecordset()
        Dim rw As DataRow
        If RsXml.Tables("Frame").Rows.Count > 0 Then
            RsXml.Tables("Frame").Rows(0).Delete()
        End If
        RsXml.Tables("Frame").Rows.Add()
        rw = RsXml.Tables("Frame").Rows(0)
        rw("Supplier") = Category
        rw("System") = SubCategory
        rw("Dimension") = Me.chkDimensions.CheckState
        rw("Axis") = RadioButton1.Checked
        rw("View") = RadioButton2.Checked
        rw("P1x") = P1(0)
        rw("P1y") = P1(1)
        rw("txtP1") = Me.txtPoint1.Text
        rw("txtP2") = Me.txtPoint2.Text
        ' These conversions are not guarded here. Non-numeric text throws to the caller, and
        ' division counts outside -32768..32767 overflow Convert.ToInt16.
        rw("Width") = Convert.ToDouble(Me.txtBreite.Text)
        rw("SecH") = Convert.ToInt16(Me.txtTeilungH.Text)
        rw("Height") = Convert.ToDouble(Me.txtHoehe.Text)
        rw("SecV") = Convert.ToInt16(Me.txtTeilungV.Text)
        rw("TopName") = Me.txtOb1.Text
        rw("TopParams") = Me.txtOb2.Text
        rw("LeftName") = Me.txtLi1.Text
        rw("LeftParams") = Me.txtLi2.Text
        rw("RightName") = Me.txtRe1.Text
        rw("RightParams") = Me.txtRe2.Text
        rw("BottomName") = Me.txtUn1.Text
        rw("BottomParams") = Me.txtUn2.Text
        rw("HName") = Me.txtHo1.Text
        rw("HParams") = Me.txtHo2.Text
        rw("VName") = Me.txtVe1.Text
        rw("VParams") = Me.txtVe2.Text
        ' The check box is stored as the string "1" or "0", not as a Boolean.
        If Me.chkKlinkung.Checked Then
            rw("ChkKlinkung") = "1"
        Else : rw("ChkKlinkung") = "0"
        End If
        ' The corner fields are stored as their ToString text.
        rw("Olk") = OLk.ToString
        rw("Ulk") = ULk.ToString
        rw("Ork") = ORk.ToString
        rw("Urk") = URk.ToString
        rw("Mlk") = MLk.ToString
        rw("Mrk") = MRk.ToString
        rw("Mmk") = MMk.ToString
        rw("Omk") = OMk.ToString
        rw("Umk") = UMk.ToString
    End Sub

#End Region

End Class
