' Loads a saved frame definition from an XML file into this control's fields and links the control
' to a running CAD application. Changing txtXmlFile reads the file into RsXml, then ReloadXml
' copies the first row of its Frame table into the text boxes, check boxes and picture buttons,
' and the category lists are filled last. The layer buttons ask the CAD application for a picked
' entity and show its layer. The six numbered slots run ExecLay after GetLIB or GetBlock succeeds,
' and can also be triggered by keys in their text boxes. The CAD drawing-changed event is passed
' on as DwgChanged.
Imports System.IO

Imports TELVOVAN.Constants
Imports TELVOVAN.Enumerations
Imports TELVOVAN.Geometry
Imports TELVOVAN.GraphicsSystem
Imports TELVOVAN.IO
Imports TELVOVAN.SymbolTable
Imports TELVOVAN.Utilities

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl
    ' Klasse für die Rahmen

    Private Sub ReloadXml()
        '...............................................
        'lesen der Xml-Daten
        Dim dr As DataRow


        ' Only row 0 is read. An empty Frame table or a missing column throws here, outside any
        ' Try, so the exception reaches the Catch in txtXmlFile_TextChanged.
        dr = RsXml.Tables("Frame").Rows(0)

        ' Category and SubCategory are kept so the caller can fill both lists after this method
        ' returns.
        Category = dr("Supplier")
        SubCategory = dr("System")

        ' DataRow items are Object and are converted implicitly to the target type. A DBNull value
        ' here throws InvalidCastException.
        chkDimensions.Checked = dr("Dimension")
        RadioButton1.Checked = dr("Axis")
        RadioButton2.Checked = dr("View")

        ' The file holds only x and y, so the z coordinate is always set to 0.
        P1(0) = dr("P1x")
        P1(1) = dr("P1y")
        P1(2) = 0.0

        txtPoint1.Text = dr("txtP1")
        txtPoint2.Text = dr("txtP2")

        ' Width, height and the two section counts go through ToString, so a numeric column type
        ' still fills the text box.
        txtBreite.Text = dr("Width").ToString
        txtTeilungH.Text = dr("SecH").ToString

        txtHoehe.Text = dr("Height").ToString
        txtTeilungV.Text = dr("SecV").ToString



        txtOb1.Text = dr("TopName")
        txtOb2.Text = dr("TopParams")

        txtLi1.Text = dr("LeftName")
        txtLi2.Text = dr("LeftParams")

        txtRe1.Text = dr("RightName")
        txtRe2.Text = dr("RightParams")

        txtUn1.Text = dr("BottomName")
        txtUn2.Text = dr("BottomParams")

        txtHo1.Text = dr("HName")
        txtHo2.Text = dr("HParams")

        txtVe1.Text = dr("VName")
        txtVe2.Text = dr("VParams")

        '-----------------------------Klinkung aus der Xml-Datei holen,
        Try
            ' A file without ChkKlinkung or any later column throws, and the empty Catch ends the
            ' block. Fields set before that point keep their new values, and the rest keep their
            ' previous ones.
            If Not IsNothing(dr("ChkKlinkung")) Then
                If dr("ChkKlinkung") = "1" Then
                    chkKlinkung.Checked = True
                Else
                    chkKlinkung.Checked = False
                End If

                ' Each position column maps a value to an image key and a number field. Olk, Ulk,
                ' Ork and Urk accept "1" to "3", and the other five accept "1" or "2". For
                ' example, Olk = "2" gives btPic1 the key OL2.bmp and sets OLk = 2. Any other
                ' value leaves the button and the field unchanged.
                If dr("Olk") = "1" Then
                    btPic1.ImageKey = "OL1.bmp"
                    OLk = 1
                End If
                If dr("Olk") = "2" Then
                    btPic1.ImageKey = "OL2.bmp"
                    OLk = 2
                End If
                If dr("Olk") = "3" Then
                    btPic1.ImageKey = "OL3.bmp"
                    OLk = 3
                End If
                If dr("Mlk") = "1" Then
                    btPic2.ImageKey = "ML1.bmp"
                    MLk = 1
                End If
                If dr("Mlk") = "2" Then
                    btPic2.ImageKey = "ML2.bmp"
                    MLk = 2
                End If
                If dr("Ulk") = "1" Then
                    btPic3.ImageKey = "UL1.bmp"
                    ULk = 1
                End If
                If dr("Ulk") = "2" Then
                    btPic3.ImageKey = "UL2.bmp"
                    ULk = 2
                End If
                If dr("Ulk") = "3" Then
                    btPic3.ImageKey = "UL3.bmp"
                    ULk = 3
                End If
                If dr("Omk") = "1" Then
                    btPic4.ImageKey = "OM1.bmp"
                    OMk = 1
                End If
                If dr("Omk") = "2" Then
                    btPic4.ImageKey = "OM2.bmp"
                    OMk = 2
                End If
                If dr("Mmk") = "1" Then
                    btPic5.ImageKey = "MM1.bmp"
                    MMk = 1
                End If
                If dr("Mmk") = "2" Then
                    btPic5.ImageKey = "MM2.bmp"
                    MMk = 2
                End If
                If dr("Umk") = "1" Then
                    btPic6.ImageKey = "UM1.bmp"
                    UMk = 1
                End If
                If dr("Umk") = "2" Then
                    btPic6.ImageKey = "UM2.bmp"
                    UMk = 2
                End If
                If dr("Ork") = "1" Then
                    btPic7.ImageKey = "OR1.bmp"
                    ORk = 1
                End If
                If dr("Ork") = "2" Then
                    btPic7.ImageKey = "OR2.bmp"
                    ORk = 2
                End If
                If dr("Ork") = "3" Then
                    btPic7.ImageKey = "OR3.bmp"
                    ORk = 3
                End If
                If dr("Mrk") = "1" Then
                    btPic8.ImageKey = "MR1.bmp"
                    MRk = 1
                End If
                If dr("Mrk") = "2" Then
                    btPic8.ImageKey = "MR2.bmp"
                    MRk = 2
                End If
                If dr("Urk") = "1" Then
                    btPic9.ImageKey = "UR1.bmp"
                    URk = 1
                End If
                If dr("Urk") = "2" Then
                    btPic9.ImageKey = "UR2.bmp"
                    URk = 2
                End If
                If dr("Urk") = "3" Then
                    btPic9.ImageKey = "UR3.bmp"
                    URk = 3
                End If

            End If
        Catch ex As Exception
        End Try

        ' The six profile rows are enabled and whitened whatever was loaded. Check_BtnOk then
        ' evaluates the filled fields.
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
        Check_BtnOk()

    End Sub

    Private Sub txtXmlFile_TextChanged(sender As System.Object, _
                ByVal e As System.EventArgs) Handles txtXmlFile.TextChanged
        '.................................................
        'start der Prozedur ver
        'die Standard Shapes werden mit Parametern gefüllt

        Dim strPath As String

        ' The handler runs on every text change, so typing a path triggers a load attempt on each
        ' keystroke.
        strPath = txtXmlFile.Text


        ' chkMixed is set before loading, even when the path does not exist.
        chkMixed.Checked = True

        ' ReadXml adds rows to existing tables, so clearing first keeps rows from the previous
        ' file out of row 0.
        RsXml.Clear()

        ' If no file exists at the path, the dataset stays empty and no field is touched.
        If File.Exists(strPath) Then
            Try
            RsXml.ReadXml(strPath)

            '-------------- Profile im ListView eintragen
            ReloadXml()
            ' This must run after ReloadXml, which sets Category and SubCategory from the file.
            Fill_Category(Category)
            Fill_SubCategory(Category, SubCategory)
            Catch ex As System.Exception
                ' Inside a Catch, Err holds the caught exception, so its description is what the
                ' user sees. Clearing afterwards discards a partly loaded dataset.
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                RsXml.Clear()
            End Try
        End If

    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles btnReset.Click
        Dialog_Reset()

    End Sub
    Private Sub AcFocus()            'Acad in den Focus holen
        ' Focus goes to the CAD window so an on-screen pick prompt reaches the user.
        basInit.AcadActivate()

    End Sub
    ''' <summary>
    ''' GetObject with an empty path only attaches to a running instance; without one, CreateObject
    ''' starts one. If both attempts fail, nothing is reported, and Acad and AcDoc keep their
    ''' previous values.
    ''' </summary>
    Private Sub AcadInit()
        '........................................
        'Initierung von AutoCAD
        ' 1. Objekt

        Try

            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)


            ' The document is taken from whichever drawing is active when the connection is made.
            AcDoc = Acad.ActiveDocument

        Catch exc As Exception

            Try

                Acad = CType(CreateObject("ZWCAD+.Application"), ZWCAD.ZcadApplication)


                AcDoc = Acad.ActiveDocument
                ' The new instance is made visible so its drawing can be used for picks.
                Acad.Visible = True

            Catch ex As Exception

            End Try

        End Try


    End Sub

    Private Sub ButtonRefresh_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRefresh.Click

        AcadInit()

    End Sub

    Private Sub ButtonCopyP_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCopyP.Click
        ' Both top fields must be non-empty. The top name and parameters are then copied to the
        ' horizontal and vertical rows.
        If txtOb1.Text <> "" And txtOb2.Text <> "" Then
            txtHo1.Text = txtOb1.Text
            txtHo2.Text = txtOb2.Text
            txtVe1.Text = txtOb1.Text
            txtVe2.Text = txtOb2.Text
            Check_BtnOk()
        End If

    End Sub
    Private Function GetLayerObject() As String


        Dim objAcadDoc As ZWCAD.ZcadDocument = Nothing
        Dim objEle As ZWCAD.ZcadEntity = Nothing
        Dim obj As Object = Nothing

        ' The connection is refreshed before each pick, and focus moves to the CAD window so the
        ' user can select there.
        AcadInit()
        AcFocus()

        Try
            objAcadDoc = Acad.ActiveDocument

            ' GetEntity prompts with txSelectObject and returns the picked entity through objEle.
            objAcadDoc.Utility.GetEntity(objEle, obj, txSelectObject & " ")

            Return objEle.Layer
        Catch ex As Exception
            ' A cancelled pick, an empty pick or a missing application all come back as an empty
            ' string, and the caller writes that into its text box.
            Return ""
        End Try
    End Function


    Private Sub ButtonLay1_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay1.Click
        ' The six layer buttons share one pattern: pick an entity, store its layer in the matching
        ' text box, then re-check the layer OK state.
        Dim tx As String = GetLayerObject()
        TextBoxLay1.Text = tx
        Check_BtnOkLay()

    End Sub

    Private Sub ButtonLay2_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay2.Click

        Dim tx As String = GetLayerObject()
        TextBoxLay2.Text = tx
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay3_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay3.Click

        Dim tx As String = GetLayerObject()
        TextBoxLay3.Text = tx
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay4_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay4.Click

        Dim tx As String = GetLayerObject()
        TextBoxLay4.Text = tx
        Check_BtnOkLay()
    End Sub

    Private Sub ButtonLay5_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay5.Click
        Dim tx As String = GetLayerObject()
        TextBoxLay5.Text = tx
        Check_BtnOkLay()
    End Sub


    Private Sub ButtonLay6_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLay6.Click
        Dim tx As String = GetLayerObject()
        TextBoxLay6.Text = tx
        Check_BtnOkLay()
    End Sub

    Private Sub bt1_Click(sender As System.Object, e As System.EventArgs) Handles bt1.Click
        ' ExecLay receives the slot number and runs only when GetLIB returns True.
        If GetLIB() Then ExecLay(1)
    End Sub
    Private Sub bt2_Click(sender As System.Object, e As System.EventArgs) Handles bt2.Click
        If GetLIB() Then ExecLay(2)
    End Sub
    Private Sub bt3_Click(sender As System.Object, e As System.EventArgs) Handles bt3.Click
        If GetLIB() Then ExecLay(3)
    End Sub
    Private Sub bt4_Click(sender As System.Object, e As System.EventArgs) Handles bt4.Click
        If GetLIB() Then ExecLay(4)
    End Sub
    Private Sub bt5_Click(sender As System.Object, e As System.EventArgs) Handles bt5.Click
        If GetLIB() Then ExecLay(5)
    End Sub
    Private Sub bt6_Click(sender As System.Object, e As System.EventArgs) Handles bt6.Click
        If GetLIB() Then ExecLay(6)
    End Sub

    '-----------------------------Benutzung 
    Private Sub btS1_Click(sender As System.Object, e As System.EventArgs) Handles btS1.Click
        ' Unlike bt1 to bt6, these handlers bring the CAD window forward first and use GetBlock as
        ' the gate.
        Call AcFocus()
        If GetBlock() Then ExecLay(1)
    End Sub
    Private Sub btS2_Click(sender As System.Object, e As System.EventArgs) Handles btS2.Click
        Call AcFocus()
        If GetBlock() Then ExecLay(2)
    End Sub
    Private Sub btS3_Click(sender As System.Object, e As System.EventArgs) Handles btS3.Click
        Call AcFocus()
        If GetBlock() Then ExecLay(3)
    End Sub
    Private Sub btS4_Click(sender As System.Object, e As System.EventArgs) Handles btS4.Click
        Call AcFocus()
        If GetBlock() Then ExecLay(4)
    End Sub
    Private Sub btS5_Click(sender As System.Object, e As System.EventArgs) Handles btS5.Click
        Call AcFocus()
        If GetBlock() Then ExecLay(5)
    End Sub
    Private Sub btS6_Click(sender As System.Object, e As System.EventArgs) Handles btS6.Click
        Call AcFocus()
        If GetBlock() Then ExecLay(6)
    End Sub

    Private Sub txt1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt6.KeyDown, txt5.KeyDown, txt4.KeyDown, txt3.KeyDown, txt2.KeyDown, txt1.KeyDown

        ' sender is late-bound, so Name and text are resolved at run time on the text box that
        ' raised the event.
        Dim strN As String = sender.Name
        ' F2 and F5 are left to other handling. This handler returns without acting on them.
        If e.KeyValue = Keys.F2 Then 'Suchen
            Exit Sub
        End If
        If e.KeyValue = Keys.F5 Then 'Aktualisieren aus ZWCAD
            Exit Sub
        End If
        ' Delete clears only the box where the key was pressed.
        If e.KeyValue = Keys.Delete Then
            sender.text = ""    'Feld löschen
        ElseIf e.KeyValue = Keys.Insert Then
            If strN = "txt1" Then
                Call bt1_Click(Nothing, Nothing)
            ElseIf strN = "txt2" Then
                Call bt2_Click(Nothing, Nothing)
            ElseIf strN = "txt3" Then
                Call bt3_Click(Nothing, Nothing)
            ElseIf strN = "txt4" Then
                Call bt4_Click(Nothing, Nothing)
            ElseIf strN = "txt5" Then
                Call bt5_Click(Nothing, Nothing)
            ElseIf strN = "txt6" Then
                Call bt6_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyValue = Keys.Enter Then
            Exit Sub
        ElseIf e.Control And e.KeyCode = Keys.A Then
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        'alle Felder leer machen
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

        ' Slot 1 stays enabled after clearing, while slots 2 to 6 are disabled with their buttons.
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

        ' The control background color gives the disabled boxes the same look as other inactive
        ' fields.
        txt2.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt3.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt4.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt5.BackColor = Color.FromKnownColor(KnownColor.Control)
        txt6.BackColor = Color.FromKnownColor(KnownColor.Control)
    End Sub

    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged

        ' The CAD event arguments are dropped. Listeners only learn that the drawing changed.
        RaiseEvent DwgChanged()

    End Sub

    ''' <summary>
    ''' The delegate has no parameters, matching DwgChanged being raised without arguments.
    ''' </summary>
    Public Delegate Sub DwgChangedEventHandler()

End Class
