' Loads frame settings from an XML file into the control's text boxes, check boxes and state
' fields, and wires the control's buttons and text boxes to the running Bricscad application. When
' the file path text changes, the data set is cleared and refilled from the file. ReloadXml then
' copies the single "Frame" row into the controls, and the category lists are refilled from
' Category and SubCategory. AcadInit attaches to the running application and stores it in Acad and
' AcDoc, which GetLayerObject and the settings readout reuse. The six numbered slots share one
' pattern: a library button, a block-pick button, and a text box whose Insert key triggers the
' library button.
Imports System.Runtime.InteropServices
Imports Teigha
Imports Autodesk
Imports BricscadApp
Imports BricscadDb
Imports BricscadGe

Imports TD_Mgd
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports System.IO.File

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Delegate with no parameters, so events of this type carry no data to their handlers.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

    Private Sub ReloadXml()

        ' Only the first row of table "Frame" is read. A missing table, an empty table or a
        ' missing column throws out of this method into the catch in txtXmlFile_TextChanged, and
        ' any controls set before the failure keep their new values.
        Dim dRowF As DataRow = RsXml.Tables("Frame").Rows(0)
        ' Category and SubCategory must be set here, because the caller passes them to
        ' Fill_Category and Fill_SubCategory right after this method returns.
        Category = dRowF("Supplier")
        SubCategory = dRowF("System")

        chkDimensions.Checked = dRowF("Dimension")
        RadioButton1.Checked = dRowF("Axis")
        RadioButton2.Checked = dRowF("View")

        ' Only x and y come from the file; the z coordinate of P1 is always forced to zero.
        P1(0) = dRowF("P1x")
        P1(1) = dRowF("P1y")
        P1(2) = 0.0

        txtPoint1.Text = dRowF("txtP1")
        txtPoint2.Text = dRowF("txtP2")

        ' The four numeric columns go through ToString, so an empty cell (DBNull) becomes an empty
        ' string here. The other text columns are assigned directly and rely on implicit
        ' conversion.
        txtBreite.Text = dRowF("Width").ToString
        txtTeilungH.Text = dRowF("SecH").ToString
        txtHoehe.Text = dRowF("Height").ToString
        txtTeilungV.Text = dRowF("SecV").ToString

        txtOb1.Text = dRowF("TopName")
        txtOb2.Text = dRowF("TopParams")
        txtLi1.Text = dRowF("LeftName")
        txtLi2.Text = dRowF("LeftParams")
        txtRe1.Text = dRowF("RightName")
        txtRe2.Text = dRowF("RightParams")
        txtUn1.Text = dRowF("BottomName")
        txtUn2.Text = dRowF("BottomParams")
        txtHo1.Text = dRowF("HName")
        txtHo2.Text = dRowF("HParams")
        txtVe1.Text = dRowF("VName")
        txtVe2.Text = dRowF("VParams")

        ' A file lacking these columns throws inside this guarded block and the exception is
        ' discarded. The check box, picture buttons and k-fields then keep their earlier values,
        ' while the rest of the reload still runs.
        Try

            If Not IsNothing(dRowF("ChkKlinkung")) Then

                If dRowF("ChkKlinkung") = "1" Then
                    chkKlinkung.Checked = True
                Else
                    chkKlinkung.Checked = False
                End If
                ' Each column is matched only against fixed strings. A value outside them, for
                ' example "4" in Olk, matches no branch, so btPic1 keeps its image and OLk its
                ' previous number. Olk, Ulk, Ork and Urk accept 1 to 3; the other five columns
                ' accept only 1 and 2.
                If dRowF("Olk") = "1" Then
                    btPic1.ImageKey = "OL1.bmp"
                    OLk = 1
                End If
                If dRowF("Olk") = "2" Then
                    btPic1.ImageKey = "OL2.bmp"
                    OLk = 2
                End If
                If dRowF("Olk") = "3" Then
                    btPic1.ImageKey = "OL3.bmp"
                    OLk = 3
                End If
                If dRowF("Mlk") = "1" Then
                    btPic2.ImageKey = "ML1.bmp"
                    MLk = 1
                End If
                If dRowF("Mlk") = "2" Then
                    btPic2.ImageKey = "ML2.bmp"
                    MLk = 2
                End If
                If dRowF("Ulk") = "1" Then
                    btPic3.ImageKey = "UL1.bmp"
                    ULk = 1
                End If
                If dRowF("Ulk") = "2" Then
                    btPic3.ImageKey = "UL2.bmp"
                    ULk = 2
                End If
                If dRowF("Ulk") = "3" Then
                    btPic3.ImageKey = "UL3.bmp"
                    ULk = 3
                End If

                ' The second and third groups repeat the pattern for btPic4 to btPic6 and btPic7
                ' to btPic9. Each image key is built from the letters of its column plus the
                ' digit, e.g. Omk "2" gives "OM2.bmp".
                If dRowF("Omk") = "1" Then
                    btPic4.ImageKey = "OM1.bmp"
                    OMk = 1
                End If
                If dRowF("Omk") = "2" Then
                    btPic4.ImageKey = "OM2.bmp"
                    OMk = 2
                End If
                If dRowF("Mmk") = "1" Then
                    btPic5.ImageKey = "MM1.bmp"
                    MMk = 1
                End If
                If dRowF("Mmk") = "2" Then
                    btPic5.ImageKey = "MM2.bmp"
                    MMk = 2
                End If
                If dRowF("Umk") = "1" Then
                    btPic6.ImageKey = "UM1.bmp"
                    UMk = 1
                End If
                If dRowF("Umk") = "2" Then
                    btPic6.ImageKey = "UM2.bmp"
                    UMk = 2
                End If

                If dRowF("Ork") = "1" Then
                    btPic7.ImageKey = "OR1.bmp"
                    ORk = 1
                End If
                If dRowF("Ork") = "2" Then
                    btPic7.ImageKey = "OR2.bmp"
                    ORk = 2
                End If
                If dRowF("Ork") = "3" Then
                    btPic7.ImageKey = "OR3.bmp"
                    ORk = 3
                End If
                If dRowF("Mrk") = "1" Then
                    btPic8.ImageKey = "MR1.bmp"
                    MRk = 1
                End If
                If dRowF("Mrk") = "2" Then
                    btPic8.ImageKey = "MR2.bmp"
                    MRk = 2
                End If
                If dRowF("Urk") = "1" Then
                    btPic9.ImageKey = "UR1.bmp"
                    URk = 1
                End If
                If dRowF("Urk") = "2" Then
                    btPic9.ImageKey = "UR2.bmp"
                    URk = 2
                End If
                If dRowF("Urk") = "3" Then
                    btPic9.ImageKey = "UR3.bmp"
                    URk = 3
                End If
            End If

        Catch ex As System.Exception

        End Try

        ' For all six edges, the name box, its two buttons and a white background are restored
        ' regardless of the file's content, so a reload undoes any disabled state left from
        ' before.
        txtOb1.Enabled = True
        txtOb1.Enabled = True
        btOb.Enabled = True
        btObS.Enabled = True
        txtOb1.BackColor = Color.White

        txtLi1.Enabled = True
        txtLi1.Enabled = True
        btLi.Enabled = True
        btLiS.Enabled = True
        txtLi1.BackColor = Color.White

        txtRe1.Enabled = True
        txtRe1.Enabled = True
        btRe.Enabled = True
        btReS.Enabled = True
        txtRe1.BackColor = Color.White

        txtUn1.Enabled = True
        txtUn1.Enabled = True
        btUn.Enabled = True
        btUnS.Enabled = True
        txtUn1.BackColor = Color.White

        txtHo1.Enabled = True
        txtHo1.Enabled = True
        btHo.Enabled = True
        btHoS.Enabled = True
        txtHo1.BackColor = Color.White

        txtVe1.Enabled = True
        txtVe1.Enabled = True
        btVe.Enabled = True
        btVeS.Enabled = True
        txtVe1.BackColor = Color.White

        ' Called last so it sees every text box in its final loaded state.
        Check_BtnOk()
    End Sub

    Private Sub txtXmlFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXmlFile.TextChanged
        ' Fires on every change of the path text, so typing a path reloads each time the text
        ' forms the name of an existing file.
        Dim sFile As String = txtXmlFile.Text
        chkMixed.Checked = True
        ' Clearing first matters because ReadXml adds to data already in the set; without it,
        ' Rows(0) could still be the previous file's row.
        RsXml.Clear()
        ' If the path does not exist, the set stays empty and all controls keep their current
        ' values.
        If Exists(sFile) Then
            Try
                RsXml.ReadXml(sFile)
                ' Must run before the fill calls because it sets the Category and SubCategory they
                ' receive.
                ReloadXml()
                Fill_Category(Category)
                Fill_SubCategory(Category, SubCategory)
            Catch ex As System.Exception
                ' On any read or load failure the data set is emptied again; controls already
                ' filled by ReloadXml are not reset.
                RsXml.Clear()
            End Try
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dialog_Reset()
    End Sub
    Private Sub AcFocus()

        AcadActivate()

    End Sub
    Private Sub AcadInit()
        '    'Zugriff auf AutoCAD Anwendung
        Try
            ' GetObject with an empty path attaches only to an already running instance and raises
            ' an error if none is running; it does not start one.
            Acad = GetObject(, "BricscadApp.AcadApplication")
            AcDoc = Acad.ActiveDocument
        Catch ex As System.Exception
            ' The second attempt repeats the same lookup and also makes the application window
            ' visible. If it fails too, Acad and AcDoc keep whatever they held before.
            Try
                Acad = GetObject(, "BricscadApp.AcadApplication")
                AcDoc = Acad.ActiveDocument
                Acad.Visible = True
            Catch ex1 As System.Exception
            End Try
        End Try

        ' The current dimension style and annotation scale system variables are read into the text
        ' boxes each time the connection is refreshed.
        txtDimStyle.Text = AcDoc.GetVariable("DIMSTYLE")
        txtScale.Text = AcDoc.GetVariable("CANNOSCALE")

    End Sub

    Private Sub ButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRefresh.Click
        AcadInit()
    End Sub

    Private Sub ButtonCopyP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopyP.Click
        'Kopiert Objektrand in die Breiten- und Höhenmaße (horizontal bzw. vertikal)
        If txtOb1.Text <> "" And txtOb2.Text <> "" Then
            ' Runs only when both top text boxes are filled. The name and parameter pair then
            ' lands unchanged in both the H and V pairs before the OK check reruns.
            txtHo1.Text = txtOb1.Text
            txtHo2.Text = txtOb2.Text
            txtVe1.Text = txtOb1.Text
            txtVe2.Text = txtOb2.Text
            Check_BtnOk()
        End If
    End Sub
    ''Aus GetObj.cs der BRX-Samples umkopiert und in VB umgesetzt
    Private Function GetLayerObject() As String

        Dim doc As BricscadApp.AcadDocument = Nothing
        Dim acEnt As AcadEntity = Nothing
        Dim resultVariant As Object = Nothing


        'Zugriff auf AutoCAD Anwendung
        AcadInit()
        ' AcadInit refreshes Acad first and AcFocus brings the application forward, so the
        ' selection prompt appears in the active drawing.
        AcFocus()
        Try
            doc = Acad.ActiveDocument
            ' GetEntity waits until the user picks an entity and returns it through acEnt.
            ' Cancelling or picking nothing raises a COM error, which the catch turns into an
            ' empty string.
            doc.Utility.GetEntity(acEnt, resultVariant, txSelectObject + " ")

            Dim Layer As String = acEnt.Layer

            Return Layer

        Catch ex As System.Exception

            Return ""

        End Try
    End Function

    Private Sub ButtonLay1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay1.Click
        ' Each of the six layer buttons writes the picked layer into its own text box, or an empty
        ' string when nothing was picked, and then rechecks the layer OK state.
        Dim LayerName As String = GetLayerObject()
        TextBoxLay1.Text = LayerName
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay2.Click
        Dim Name As String = GetLayerObject()
        TextBoxLay2.Text = Name
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay3.Click
        Dim Name As String = GetLayerObject()
        TextBoxLay3.Text = Name
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay4.Click
        Dim Name As String = GetLayerObject()
        TextBoxLay4.Text = Name
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay5.Click
        Dim Name As String = GetLayerObject()
        TextBoxLay5.Text = Name
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLay6.Click
        Dim Name As String = GetLayerObject()
        TextBoxLay6.Text = Name
        Check_BtnOkLay()
    End Sub


    Private Sub bt1_Click(sender As System.Object, e As System.EventArgs) Handles bt1.Click
        ' The slot index, 1 to 6, is passed to ExecLay only when GetLIB returns True.
        If GetLIB() Then
            ExecLay(1)
        End If
    End Sub

    Private Sub bt2_Click(sender As System.Object, e As System.EventArgs) Handles bt2.Click
        If GetLIB() Then
            ExecLay(2)
        End If
    End Sub

    Private Sub bt3_Click(sender As System.Object, e As System.EventArgs) Handles bt3.Click
        If GetLIB() Then
            ExecLay(3)
        End If
    End Sub

    Private Sub bt4_Click(sender As System.Object, e As System.EventArgs) Handles bt4.Click
        If GetLIB() Then
            ExecLay(4)
        End If
    End Sub

    Private Sub bt5_Click(sender As System.Object, e As System.EventArgs) Handles bt5.Click
        If GetLIB() Then
            ExecLay(5)
        End If
    End Sub

    Private Sub bt6_Click(sender As System.Object, e As System.EventArgs) Handles bt6.Click
        If GetLIB() Then
            ExecLay(6)
        End If
    End Sub

    Private Sub btS1_Click(sender As System.Object, e As System.EventArgs) Handles btS1.Click
        ' The block-pick buttons first activate the application so the pick happens there. They
        ' then run ExecLay for their slot only if GetBlock returns True.
        AcFocus()
        If GetBlock() Then
            ExecLay(1)
        End If
    End Sub

    Private Sub btS2_Click(sender As System.Object, e As System.EventArgs) Handles btS2.Click
        AcFocus()
        If GetBlock() Then
            ExecLay(2)
        End If
    End Sub

    Private Sub btS3_Click(sender As System.Object, e As System.EventArgs) Handles btS3.Click
        AcFocus()
        If GetBlock() Then
            ExecLay(3)
        End If
    End Sub

    Private Sub btS4_Click(sender As System.Object, e As System.EventArgs) Handles btS4.Click
        AcFocus()
        If GetBlock() Then
            ExecLay(4)
        End If
    End Sub

    Private Sub btS5_Click(sender As System.Object, e As System.EventArgs) Handles btS5.Click
        AcFocus()
        If GetBlock() Then
            ExecLay(5)
        End If
    End Sub

    Private Sub btS6_Click(sender As System.Object, e As System.EventArgs) Handles btS6.Click
        AcFocus()
        If GetBlock() Then
            ExecLay(6)
        End If
    End Sub


    Private Sub txt1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt6.KeyDown, txt5.KeyDown, txt4.KeyDown, txt3.KeyDown, txt2.KeyDown, txt1.KeyDown

        ' sender is typed Object, so Name and text are resolved late-bound. One handler serves all
        ' six slot text boxes and tells them apart by control name.
        Dim textfeld As String = sender.Name

        If e.KeyValue = Keys.F2 Then
        ElseIf e.KeyValue = Keys.F5 Then
        ElseIf e.KeyValue = Keys.Delete Then
            ' Delete empties the slot box that received the key.
            sender.text = ("")
        ElseIf e.KeyValue = Keys.Insert Then
            ' Insert triggers the library button of the same slot. Passing Nothing for sender and
            ' arguments works because those click handlers read neither.
            If textfeld = "txt1" Then
                bt1_Click(Nothing, Nothing)
            ElseIf textfeld = "txt2" Then
                bt2_Click(Nothing, Nothing)
            ElseIf textfeld = "txt3" Then
                bt3_Click(Nothing, Nothing)
            ElseIf textfeld = "txt4" Then
                bt4_Click(Nothing, Nothing)
            ElseIf textfeld = "txt5" Then
                bt5_Click(Nothing, Nothing)
            ElseIf textfeld = "txt6" Then
                bt6_Click(Nothing, Nothing)
            End If

        ElseIf e.KeyValue = Keys.Enter Then

        ElseIf (e.Control And e.KeyCode = Keys.A) Then

        End If

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        ' Clears both text boxes of all six slots.
        txt1.Text = ""
        txt1b.Text = ""
        txt2.Text = ""
        txt2b.Text = ""
        txt3.Text = ""
        txt3b.Text = ""
        txt4.Text = ""
        txt4b.Text = ""
        txt5.Text = ""
        txt5b.Text = ""
        txt6.Text = ""
        txt6b.Text = ""

        ' Slots 2 to 6 are disabled together with their two buttons and greyed, while slot 1 is
        ' left untouched, so after a reset only the first slot can be filled.
        txt2.Enabled = False
        bt2.Enabled = False
        btS2.Enabled = False
        txt3.Enabled = False
        bt3.Enabled = False
        btS3.Enabled = False
        txt4.Enabled = False
        bt4.Enabled = False
        btS4.Enabled = False
        txt5.Enabled = False
        bt5.Enabled = False
        btS5.Enabled = False
        txt6.Enabled = False
        bt6.Enabled = False
        btS6.Enabled = False

        txt2.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt3.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt4.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt5.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt6.BackColor = Color.FromKnownColor(KnownColor.Control)

    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        ' Handlers receive no arguments, so they must query the new active drawing themselves.
        RaiseEvent DwgChanged()
    End Sub

End Class
