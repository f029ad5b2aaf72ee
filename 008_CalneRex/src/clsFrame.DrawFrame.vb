' Draws window frames in a CAD application that is driven through its automation interface. On the
' first tab, the frame is defined either by a picked corner point or by the offset of a picked
' boundary. Its sizes go to the user registry, and a script built by CreateScript is replayed in
' the drawing. On the second tab, the user selects polylines on screen, and each one lying on a
' configured layer is passed with that layer's parameter set to MbaProfil.MbaProfil2. The fields
' P1, P1b and Bound1 carry the corner point, the last drawn corner and a temporary boundary entity
' between the click handlers, while cev's document handlers are paused during drawing and re-added
' in Finally blocks.
Imports GcadVbaLib
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    'Needed to keep sizes while leftclick etc.

    Public txMbaFrame As String


    ''' <summary>
    ''' Tab index 0 picks the point or boundary frame; any other tab picks the polyline-based path.
    ''' </summary>
    Private Sub btDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If TabControl1.SelectedIndex = 0 Then
            DrawFrame1()
        Else
            DrawFrame2()
        End If

    End Sub

    Private Sub DrawFrame1()

        If txtPoint1.Text = "1" Then 'Frame via Point do not check if boundaries changed
            ' Only point mode saves width, height and the horizontal and vertical division counts;
            ' boundary mode leaves the stored values unchanged.
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") = txtBreite.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") = txtHoehe.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") = txtTeilungH.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") = txtTeilungV.Text
        End If

        ' P1b holds the corner used by the previous draw. If the new corner matches it in x, y and
        ' z, the user is asked to confirm, and answering No returns without drawing and brings the
        ' panel to the front.
        If P1b(0) = P1(0) And P1b(1) = P1(1) And P1b(2) = P1(2) Then
            If MsgBox(txSamePoint, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, txMbaFrame) = MsgBoxResult.No Then
                Me.BringToFront()
                Exit Sub
            End If
        End If
        ' The corner is recorded before drawing, so even a draw that later fails becomes the
        ' reference for the next same-point check.
        P1b(0) = P1(0)
        P1b(1) = P1(1)
        P1b(2) = P1(2)


        AcadInit()

        ' The flag starts True and is handed to CreateScript; the script in File1 is only run when
        ' the flag comes back False.
        Dim insert_succeed As Boolean
        insert_succeed = True
        Try
            ' Document event handlers stay paused while the script is built and sent, and Finally
            ' restores them whether or not an exception occurs.
            cev.StopDocumentHandlers()
            CreateScript(insert_succeed)

            If insert_succeed = False Then
                ' With FILEDIA at 0, SCRIPT takes the file name from the command line instead of a
                ' dialog; the value is set back to 1 after sending.
                Acad.ActiveDocument.SetVariable("FILEDIA", 0)
                ' With xCAD "acad" the full path is sent in quotes. Otherwise the extension is cut
                ' off, so "C:\tmp\frame.scr" is sent as C:\tmp\frame without quotes.
                If xCAD = "acad" Then
                    Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & """" & File1 & """" & vbCr)
                Else
                    Dim fiObjekt As New IO.FileInfo(File1)
                    Dim ext As String = fiObjekt.Extension
                    Dim NamWith As String = Mid(File1, 1, File1.Length - ext.Length)
                    Acad.ActiveDocument.SendCommand("SCRIPT" & vbCr & NamWith & vbCr)
                End If
                Acad.ActiveDocument.SetVariable("FILEDIA", 1)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            cev.AddDocumentHandlers()
        End Try

        ' After drawing, the temporary boundary from boundary mode is removed and the offset field
        ' disabled, since P1 and the sizes were already taken from it.
        If Not (Bound1 Is Nothing) Then
            Bound1.Delete()
            Bound1 = Nothing
            txtOffset.Enabled = False
        End If

        If ChkClose.Checked Then
        End If

    End Sub

    Private Sub DrawFrame2()

        ' Declared outside Try so Finally can still delete the selection set if an error leaves it
        ' alive.
        Dim ssThis As GcadSelectionSet = Nothing
        Try
            cev.StopDocumentHandlers()

            Dim NumMat As Int32
            AcadInit()

            Dim AcadObject As Object
            Dim AcadKlon As GcadEntity = Nothing

            AcadObject = Acad.ActiveDocument
            ' The current time is part of the name so repeated runs do not collide with an
            ' existing selection set name.
            ssThis = AcadObject.SelectionSets.Add("Frm" + Now.ToString)

            AcFocus()

            ssThis.SelectOnScreen()

            Read_ParamLay()

            Dim entity_Counter As Int32
            ' The upper bound is Count - 1, so an empty selection gives a zero-length array and
            ' the loop below does nothing.
            entity_Counter = ssThis.Count - 1

            Dim aryentity(entity_Counter) As GcadEntity
            For i As Int32 = 0 To (ssThis.Count - 1)
                aryentity(i) = ssThis(i)
            Next

            For NumMat = 0 To aryentity.Count - 1
                AcadKlon = aryentity(NumMat)
                ' Only lightweight and old-style polylines are processed; every other entity type
                ' is skipped.
                If (AcadKlon.ObjectName = "AcDbLightWeightPolyline") Or (AcadKlon.ObjectName = "AcDbPolyline") Then

                    Dim LayerName As String = AcadKlon.Layer
                    Dim Index As Int32 = -1
                    ' The layer is checked against the six layer boxes in order. The first match
                    ' gives Index 0 to 5, a name repeated in two boxes resolves to the lower one,
                    ' and no match leaves -1 so the entity is skipped.
                    If TextBoxLay1.Text = LayerName Then
                        Index = 0
                    ElseIf TextBoxLay2.Text = LayerName Then
                        Index = 1
                    ElseIf TextBoxLay3.Text = LayerName Then
                        Index = 2
                    ElseIf TextBoxLay4.Text = LayerName Then
                        Index = 3
                    ElseIf TextBoxLay5.Text = LayerName Then
                        Index = 4
                    ElseIf TextBoxLay6.Text = LayerName Then
                        Index = 5
                    End If

                    If Index > -1 Then
                        Dim NumOfB1 As Int32 = 0
                        Dim NumOfT1 As Int32 = 1
                        ' Par holds 18 entries per layer set, filled by Read_ParamLay, with set k
                        ' occupying Par(1 + 18k) to Par(18 + 18k). For Index 2, n is 36, so
                        ' BlockName comes from Par(38) and LinkParam2 from Par(54).
                        Dim n As Int32 = Index * 18

                        Dim BlockName As String = Par(2 + n)
                        Dim LinkParam2 As String = Par(18 + n)
                        ' Decimal commas become points, so the values are passed with a point as
                        ' the decimal separator.
                        Dim TopName As String = Replace(Par(17 + n), ",", ".")
                        Dim Sec_V_Mitte As String = Replace(Par(6 + n), ",", ".")
                        Dim Sec_V_Unten As String = Replace(Par(5 + n), ",", ".")
                        Dim Sec_H_Oben As String = Replace(Par(9 + n), ",", ".")
                        Dim Sec_H_Links As String = Replace(Par(8 + n), ",", ".")
                        Dim Sec_H_Rechts As String = Replace(Par(10 + n), ",", ".")

                        ' If this text does not convert to Int32, the exception ends the loop for
                        ' all remaining entities and Catch shows the message.
                        NumOfB1 = CType(Replace(Par(1 + n), ",", "."), Int32)

                        Dim LinkParam1 As String = Par(3 + n)

                        Dim OLk As String = Replace(Par(12 + n), ",", ".")
                        Dim ULk As String = Replace(Par(13 + n), ",", ".")
                        Dim ORk As String = Replace(Par(14 + n), ",", ".")
                        Dim URk As String = Replace(Par(15 + n), ",", ".")
                        Dim MMk As String = Replace(Par(16 + n), ",", ".")

                        ' Each matching polyline is passed as AcadKlon together with its layer
                        ' set's values; the literal "0", Nothing and True arguments are the same
                        ' for every entity.
                        MbaProfil.MbaProfil2(BlockName, LinkParam2, TopName, Sec_V_Mitte, Sec_V_Unten, Sec_H_Oben, Sec_H_Links, Sec_H_Rechts,
                                             NumOfB1, NumOfT1, LinkParam1, "0", "0", "0", OLk, ULk, ORk, URk, MMk, Nothing, Nothing, AcadKlon, Nothing, True)

                    End If



                End If
            Next

            ' Clearing the reference here keeps Finally from deleting the set a second time.
            ssThis.Delete()
            ssThis = Nothing

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Finally
            ' This runs even after an error, which the Catch above reports in a message.
            cev.AddDocumentHandlers()
            If Not (ssThis Is Nothing) Then
                ssThis.Delete()
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Prompts with txCornerLeft and copies the returned x, y and z into P1. Point mode is marked
    ''' by txtPoint1 "1" and txtPoint2 "0", which DrawFrame1 and FillXmlRecordset read. Check_BtnOk
    ''' runs on success and on error alike, so button state is always refreshed.
    ''' </summary>
    Private Sub btnGetPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            AcadInit()
            AcFocus()
            Dim returnValue As Object = Nothing
            returnValue = AcDoc.Utility.GetPoint(, txCornerLeft & " ")

            P1(0) = returnValue(0)
            P1(1) = returnValue(1)
            P1(2) = returnValue(2)

            txtBreite.Enabled = True
            txtHoehe.Enabled = True


            lblOffset.Visible = False
            txtOffset.Visible = False
            txtPoint1.Text = "1"
            txtPoint2.Text = "0"

            Check_BtnOk()

        Catch ex1 As System.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txMbaFrame)
            Check_BtnOk()
        End Try
    End Sub

    ''' <summary>
    ''' The Close check box state is stored in the current user's registry as "1" or "0".
    ''' </summary>
    Private Sub ChkClose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ChkClose.Checked Then
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "1"
        Else
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "0"
        End If
    End Sub

    ''' <summary>
    ''' Boundary mode locks width and height because they come from the boundary's bounding box. It
    ''' sets the offset to 30, deletes any earlier boundary and asks DrawBoundaryCom for a new one,
    ''' stopping with a message if none is returned.
    ''' </summary>
    Private Sub btnGetPoint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim OffSet As Double = 30
        Dim Pmax = Nothing
        Dim Pmin = Nothing
        Dim Ecke1 = Nothing

        txtBreite.Enabled = False
        txtHoehe.Enabled = False

        lblOffset.Visible = True
        txtOffset.Visible = True
        txtOffset.Enabled = True
        txtOffset.Text = OffSet.ToString
        If Not (Bound1 Is Nothing) Then
            Bound1.Delete()
            Bound1 = Nothing
        End If
        Bound1 = DrawBoundaryCom()
        If Bound1 Is Nothing Then
            MsgBox(txNoBoundary, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' Boundary mode always starts with one horizontal and one vertical division.
        txtTeilungH.Text = "1"
        txtTeilungV.Text = "1"


        ' Called directly so P1, width and height are filled from the default offset before the
        ' user edits it.
        txtOffset_LostFocus(Nothing, Nothing)

        Me.Show()

        txtPoint2.Text = "1"
        txtPoint1.Text = "0"


        Check_BtnOk()


        btnToggle_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Offset returns an array of new entities; only element 0 is measured and then deleted, so no
    ''' offset copy stays in the drawing. A box from (10,20,0) to (110,70,0) gives P1 (10,20,0),
    ''' width 100 and height 50. If the offset text does not convert, or any other error occurs,
    ''' btDraw is disabled.
    ''' </summary>
    Private Sub txtOffset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NeuerPline1
        Dim AlterPmin = Nothing
        Dim AlterPmax = Nothing

        Try
            Dim Offset As Double = Convert.ToDouble(txtOffset.Text)
            NeuerPline1 = Bound1.Offset(Offset)
            NeuerPline1(0).GetBoundingBox(AlterPmin, AlterPmax)
            NeuerPline1(0).Delete()

            Dim Pmin_Pline1 = AlterPmin
            P1(0) = Pmin_Pline1(0)
            P1(1) = Pmin_Pline1(1)
            P1(2) = Pmin_Pline1(2)

            txtBreite.Text = (AlterPmax(0) - AlterPmin(0)).ToString
            txtHoehe.Text = (AlterPmax(1) - AlterPmin(1)).ToString


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            btDraw.Enabled = False
        End Try
    End Sub

    Private Sub lblTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The title click toggles only while Whiped_Out is False.
        If Whiped_Out = False Then
            btnToggle_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub lblTitle_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Removes the temporary boundary entity from the drawing if one exists.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not (Bound1 Is Nothing) Then
            Bound1.Delete()
            Bound1 = Nothing
        End If
    End Sub

    Sub btnToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)



    End Sub

    ''' <summary>
    ''' Writes the same registry values as DrawFrame1 and then builds the script. When File1 is not
    ''' empty, its path goes into USERS5 and USERR1 is set to 1.1 before the macro manager command
    ''' is sent.
    ''' </summary>
    Private Sub btnScriptSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If txtPoint1.Text = "1" Then 'Frame via Point do not check if boundaries changed
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") = txtBreite.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") = txtHoehe.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") = txtTeilungH.Text
            Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") = txtTeilungV.Text
        End If

        btnToggle_Click(Nothing, Nothing)
        CreateScript(False)
        If File1 <> "" Then
            AcadActivate()
            ' GetObject with no path attaches to the running application instance instead of
            ' starting a new one.
            Acad = GetObject(, "GCAD.Application")
            AcDoc = Acad.ActiveDocument
            AcDoc.SetVariable("USERS5", File1)
            AcDoc.SetVariable("USERR1", 1.1)
            AcDoc.SendCommand("mba_macromanager ")
        End If
    End Sub

    Private Sub btnScriptGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AcadActivate()
        Acad = GetObject(, "GCAD.Application")
        AcDoc = Acad.ActiveDocument
        ' Same command as btnScriptSave_Click, but with USERR1 set to 1.2 and no path written to
        ' USERS5.
        AcDoc.SetVariable("USERR1", 1.2)
        AcDoc.SendCommand("mba_macromanager ")
    End Sub

    ''' <summary>
    ''' Clears any existing Frame rows first. A non-empty XmlFile naming an existing file is loaded
    ''' into RsXml and the method returns. A name that does not exist is emptied, which also empties
    ''' the caller's ByRef variable, and after one jump back the code falls through to build the
    ''' table.
    ''' </summary>
    Private Sub GetXmlRecordset(Optional ByRef XmlFile As String = "")

        If RsXml.Tables.Count > 0 Then
            If RsXml.Tables("Frame").Rows.Count > 0 Then
                RsXml.Tables("Frame").Rows(0).Delete()
            End If
            RsXml.Tables("Frame").Clear()
        End If

again:
        If Not XmlFile = "" Then
            If System.IO.File.Exists(XmlFile) Then
                RsXml.ReadXml(XmlFile)
                Exit Sub
            Else
                XmlFile = ""
            End If
            GoTo again
        End If

        ' The Frame table and its columns are created only when absent, so calling this again
        ' keeps an existing schema.
        If RsXml.Tables.Count = 0 Then
            RsXml.Tables.Add(New DataTable("Frame"))
        End If
        If RsXml.Tables("Frame").Columns.Count = 0 Then
        With RsXml

            .Tables("Frame").Columns.Add(New DataColumn("ID", GetType(Int32)))
            .Tables("Frame").Columns.Add(New DataColumn("Supplier", GetType(Int32)))
            .Tables("Frame").Columns.Add(New DataColumn("System", GetType(Int32)))
            .Tables("Frame").Columns.Add(New DataColumn("Dimension", GetType(Boolean)))
            .Tables("Frame").Columns.Add(New DataColumn("Axis", GetType(Boolean)))
            .Tables("Frame").Columns.Add(New DataColumn("View", GetType(Boolean)))

            .Tables("Frame").Columns.Add(New DataColumn("P1x", GetType(Double)))
            .Tables("Frame").Columns.Add(New DataColumn("P1y", GetType(Double)))
            .Tables("Frame").Columns.Add(New DataColumn("txtP1", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("txtP2", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Width", GetType(Double)))
            .Tables("Frame").Columns.Add(New DataColumn("SecH", GetType(Int32)))
            .Tables("Frame").Columns.Add(New DataColumn("Height", GetType(Double)))
            .Tables("Frame").Columns.Add(New DataColumn("SecV", GetType(Int32)))

            .Tables("Frame").Columns.Add(New DataColumn("TopName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("TopParams", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("LeftName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("LeftParams", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("RightName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("RightParams", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("BottomName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("BottomParams", GetType(String)))

            .Tables("Frame").Columns.Add(New DataColumn("HName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("HParams", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("VName", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("VParams", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("ChkKlinkung", GetType(String)))

            .Tables("Frame").Columns.Add(New DataColumn("Olk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Ulk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Ork", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Urk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Mlk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Mrk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Mmk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Omk", GetType(String)))
            .Tables("Frame").Columns.Add(New DataColumn("Umk", GetType(String)))

            ' ID numbers start at 1 and increase with each row added.
            .Tables("Frame").Columns("ID").AutoIncrement = True
            .Tables("Frame").Columns("ID").AutoIncrementSeed = 1

        End With
        End If
    End Sub

    Private Sub FillXmlRecordset()
        If RsXml.Tables("Frame").Rows.Count > 0 Then
            RsXml.Tables("Frame").Rows.RemoveAt(0)
        End If

        RsXml.Tables("Frame").Rows.Add()
        With RsXml.Tables("Frame").Rows(0)
            .Item("Supplier") = Category
            .Item("System") = SubCategory

            .Item("Dimension") = chkDimensions.CheckState
            .Item("Axis") = RadioButton1.Checked
            .Item("View") = RadioButton2.Checked

            .Item("P1x") = P1(0)
            .Item("P1y") = P1(1)

            .Item("txtP1") = txtPoint1.Text
            .Item("txtP2") = txtPoint2.Text
            .Item("Width") = Convert.ToDouble(txtBreite.Text)
            .Item("SecH") = Convert.ToInt16(txtTeilungH.Text)
            .Item("Height") = Convert.ToDouble(txtHoehe.Text)
            .Item("SecV") = Convert.ToInt16(txtTeilungV.Text)

            .Item("TopName") = txtOb1.Text
            .Item("TopParams") = txtOb2.Text
            .Item("LeftName") = txtLi1.Text
            .Item("LeftParams") = txtLi2.Text
            .Item("RightName") = txtRe1.Text
            .Item("RightParams") = txtRe2.Text
            .Item("BottomName") = txtUn1.Text
            .Item("BottomParams") = txtUn2.Text

            .Item("HName") = txtHo1.Text
            .Item("HParams") = txtHo2.Text
            .Item("VName") = txtVe1.Text
            .Item("VParams") = txtVe2.Text

            ' The column is String, so the check box is stored as "1" or "0".
            If chkKlinkung.Checked Then
                .Item("ChkKlinkung") = "1"
            Else
                .Item("ChkKlinkung") = "0"
            End If

            ' The nine corner values are stored as text via ToString, matching the String columns.
            .Item("Olk") = OLk.ToString
            .Item("Ulk") = ULk.ToString
            .Item("Ork") = ORk.ToString
            .Item("Urk") = URk.ToString
            .Item("Mlk") = MLk.ToString
            .Item("Mrk") = MRk.ToString
            .Item("Mmk") = MMk.ToString
            .Item("Omk") = OMk.ToString
            .Item("Umk") = UMk.ToString
        End With


    End Sub

End Class
