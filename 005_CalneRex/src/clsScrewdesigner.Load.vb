' Runs the screw designer control's startup and forwards user input to its worker routines. On
' Load it finds the XML database folder from a per-user registry value, or a default under the
' common application data folder. It then reads the designer and saved-screw XML files into two
' DataSets, resets the D fields, fills the list and the saved searches, and only then sets
' AllLoaded. Most change handlers call their matching routine with the N suffix only while both
' AllLoaded and AllLoaded2 are True, so events raised while the controls are being filled do
' nothing. The drop-down handlers set psScrew.KeepFocus while a list is open, and the head
' material choice is copied down to every checked part.
Imports ZWCAD
Imports ZwSoft.ZwCAD.Runtime
Imports Microsoft.Win32

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Public WithEvents tab_M1 As System.Windows.Forms.Label


    ''' <summary>
    ''' Load sets AllLoaded only as its last step. If the designer database is missing, it shows a
    ''' message and exits early, so AllLoaded stays False and every handler guarded by it stays
    ''' inert.
    ''' </summary>
    Private Sub clsScrewdesigner_Load(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles MyBase.Load

        ' CurrentDB receives SCR_Designer.xml and CurrentDB1 receives SCR_MyScrew.xml, both read
        ' from the same folder further down.
        CurrentDB = New DataSet("SCR")
        CurrentDB1 = New DataSet("MyScrew")
        Dim DatabasePath As String = ""
        MsgTitle = txScrewdesigner
        ' An empty result is taken to mean that no folder has been stored yet, which triggers the
        ' default on the next line.
        DatabasePath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\SCR\dbpath")
        ' The stored path is joined to the file names without a separator, so it must end in a
        ' backslash, as the default does (…\CALDATEC\Database\ + SCR_Designer.xml).
        If DatabasePath = "" Then DatabasePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\"
        dbName = DatabasePath + ("SCR_Designer.xml")
        dbName_gesp = DatabasePath + ("SCR_MyScrew.xml")
        ' Only the existence of the designer file decides whether loading goes on; the saved-screw
        ' file is read later without its own check.
        If System.IO.File.Exists(dbName) Then
            If System.IO.File.Exists(dbName) Then

                ' OpenSubKey returns Nothing when the key does not exist, so the key is created
                ' before the value is written. Both branches store the folder actually used, so a
                ' default path is kept once the database has been found there.
                If Registry.CurrentUser.OpenSubKey("Software\CALDATEC\SCR") IsNot Nothing Then
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\SCR\dbpath", DatabasePath)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\SCR")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\SCR\dbpath", DatabasePath)
                End If

            End If
        Else
            ' The exit happens before the DataSets are read, so CurrentDB and CurrentDB1 stay as
            ' empty DataSets.
            MsgBox(txDbNotFound, MsgBoxStyle.Critical, txScrewdesigner)
            Exit Sub
        End If

        ' Block files are taken from a symbol folder under AppPath, not from the database folder.
        Blocksource = AppPath + "\symbol\"
        ' ReadXml adds rows to tables that already exist, so each DataSet is cleared first and
        ' then holds only the file's contents.
        CurrentDB.Clear()
        CurrentDB.ReadXml(dbName)

        CurrentDB1.Clear()
        CurrentDB1.ReadXml(dbName_gesp)
        ' All six D fields start as "0" before the list is filled.
        D1.Text = "0"
        D2.Text = "0"
        D3.Text = "0"
        D4.Text = "0"
        D5.Text = "0"
        D6.Text = "0"
        ' Hiralevel is set to 1 before ListViewFill, as the image handlers below also do before
        ' they refill the list.
        Hiralevel = 1
        ListViewFill()
        GespeicherteSuchen()
        ' Setting this last unlocks the handlers below. Those that also test AllLoaded2 stay inert
        ' until that flag is set as well.
        AllLoaded = True
    End Sub
    Private Sub Check_kopf_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_kopf.CheckStateChanged
        ' Each handler in this group runs its part routine only when both load flags are True.
        ' With the single-line If, every statement after Then, including the TestN calls, belongs
        ' to the condition.
        If AllLoaded = True And AllLoaded2 = True Then Check_kopfN()
    End Sub
    Private Sub Check_M_1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_M_1.CheckStateChanged
        If AllLoaded = True And AllLoaded2 = True Then Check_M_1N() : TestN()
    End Sub
    Private Sub Check_M_2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_M_2.CheckStateChanged
        If AllLoaded = True And AllLoaded2 = True Then Check_M_2N() : TestN() : TestN()
    End Sub
    Private Sub Check_S_o1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_S_o1.CheckStateChanged
        ' The top part's block name is cleared after TestN, so that field is blank after this
        ' checkbox changes.
        If AllLoaded = True And AllLoaded2 = True Then Check_S_o1N() : TestN() : Blockname1.Text = ""
    End Sub
    Private Sub Check_S_o2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_S_o2.CheckStateChanged
        If AllLoaded = True And AllLoaded2 = True Then Check_S_o2N() : TestN()
    End Sub
    Private Sub Check_S_u1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_S_u1.CheckStateChanged
        If AllLoaded = True And AllLoaded2 = True Then Check_S_u1N() : TestN()
    End Sub
    Private Sub Check_S_u2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check_S_u2.CheckStateChanged
        If AllLoaded = True And AllLoaded2 = True Then Check_S_u2N() : TestN()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Only AllLoaded is tested here, so this button works before AllLoaded2 is set.
        If AllLoaded = True Then neudefN()
    End Sub
    Private Sub Einf_oben_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Einf_Oben.Click
        ' The button acts only while its background is the Gelb colour. It resets both buttons to
        ' the normal control colour, so a second click does nothing until something turns a button
        ' yellow again. DWish is cleared and NewIn is set before Einf_obenN runs.
        If Einf_Oben.BackColor = ColorTranslator.FromOle(Gelb) Then DWish = "" : NewIn = True : Einf_Oben.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control) : Einf_Unten.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control) : Einf_obenN()
    End Sub
    Private Sub Einf_unten_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Einf_Unten.Click
        ' Same as the upper insert button, ending with Einf_untenN instead.
        If Einf_Unten.BackColor = ColorTranslator.FromOle(Gelb) Then DWish = "" : NewIn = True : Einf_Unten.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control) : Einf_Oben.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control) : Einf_untenN()
    End Sub
    Private Sub Einfügen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonDraw.Click
        Try
            ' A True result from CheckZeroPoint stops drawing before AutoCADini or any size
            ' routine runs.
            If CheckZeroPoint() Then _
                                   Exit Sub
            AutoCADini()

            ' The wait cursor is reset both at the end of the Try block and in the Catch, because
            ' there is no Finally block.
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            'Alle dicken schieben
            nenncombo_S_o1N()
            ' The size routines for all six parts run in a fixed order before SClengh and
            ' Schnittstelle, so those two see the results of all six.
            nenncombo_S_o2N()
            nenncombo_S_u1N()
            nenncombo_S_u2N()
            nenncombo_M_1N()
            nenncombo_M_2N()
            SClengh()
            Schnittstelle()
            Cursor = System.Windows.Forms.Cursors.Default
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txScrewdesigner)
        End Try
    End Sub
    Private Sub ToolStripComboBox1_DropDown(sender As Object, e As System.EventArgs) Handles ToolStripComboBox1.DropDown
        ' KeepFocus is switched only when psScrew.Dock is not 0. Here it is set while the
        ' saved-search list is open and cleared again when it closes.
        If Not psScrew.Dock.Equals(0) Then psScrew.KeepFocus = True
    End Sub

    Private Sub ToolStripComboBox1_DropDownClosed(sender As Object, e As System.EventArgs) Handles ToolStripComboBox1.DropDownClosed
        If Not psScrew.Dock.Equals(0) Then psScrew.KeepFocus = False
    End Sub
    ''' <summary>
    ''' One handler serves the drop-down event of every listed combo box. Any combo added here must
    ''' also be added to LeaveFocus, or KeepFocus stays True after that list closes.
    ''' </summary>
    Private Sub KeepFocus(sender As Object, e As System.EventArgs) Handles Material_M_2.DropDown, oberfl_M_2.DropDown, nenncombo_M_2.DropDown, Material_M_1.DropDown, oberfl_M_1.DropDown, nenncombo_M_1.DropDown, nenncombo_S_u2.DropDown, oberfl_S_u2.DropDown, Material_S_u2.DropDown, Material_S_u1.DropDown, oberfl_S_u1.DropDown, nenncombo_S_u1.DropDown, nenncombo_S_o2.DropDown, nenncombo_S_o1.DropDown, oberfl_S_o2.DropDown, oberfl_S_o1.DropDown, Material_S_o2.DropDown, Material_S_o1.DropDown, oberflkopf.DropDown, MaterialKopf.DropDown, nenncombo.DropDown
        If Not psScrew.Dock.Equals(0) Then psScrew.KeepFocus = True
    End Sub
    Private Sub LeaveFocus(sender As Object, e As System.EventArgs) Handles Material_M_2.DropDownClosed, oberfl_M_2.DropDownClosed, nenncombo_M_2.DropDownClosed, Material_M_1.DropDownClosed, oberfl_M_1.DropDownClosed, nenncombo_M_1.DropDownClosed, nenncombo_S_u2.DropDownClosed, oberfl_S_u2.DropDownClosed, Material_S_u2.DropDownClosed, Material_S_u1.DropDownClosed, oberfl_S_u1.DropDownClosed, nenncombo_S_u1.DropDownClosed, nenncombo_S_o2.DropDownClosed, nenncombo_S_o1.DropDownClosed, oberfl_S_o2.DropDownClosed, oberfl_S_o1.DropDownClosed, Material_S_o2.DropDownClosed, Material_S_o1.DropDownClosed, oberflkopf.DropDownClosed, MaterialKopf.DropDownClosed, nenncombo.DropDownClosed
        If Not psScrew.Dock.Equals(0) Then psScrew.KeepFocus = False
    End Sub
    Private Sub Gespeicherte_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Loading a saved search runs Reload_Saved, then Check_alle, then Katzuruek(False), in
        ' that order, and only after CheckZeroPoint has allowed it.
        If AllLoaded = True And AllLoaded2 = True Then
            If CheckZeroPoint() Then _
                                          Exit Sub
            Reload_Saved()
            Check_alle()
            Katzuruek(False)
        End If
    End Sub
    Private Sub Image2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image2.Click
        ' Each image handler rebuilds the top level of the list and, when the first entry is
        ' t_Innensechskant, selects a fixed entry and runs Listview1. It needs at least one item,
        ' and at least seven when that first entry matches.
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(6).Selected = True : Listview1()
    End Sub
    Private Sub Image3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image3.Click
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(6).Selected = True : Listview1()
    End Sub
    Private Sub Image4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image4.Click
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(6).Selected = True : Listview1()
    End Sub
    Private Sub Image5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image5.Click
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(6).Selected = True : Listview1()
    End Sub
    Private Sub Image6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image6.Click
        ' Image6 and Image7 select entry 2 instead of entry 6, so they need only three items when
        ' the first one matches.
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(2).Selected = True : Listview1()
    End Sub
    Private Sub Image7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image7.Click
        Hiralevel = 1 : ListViewFill() : If ListView.Items.Item(0).Text = t_Innensechskant Then ListView.Items.Item(2).Selected = True : Listview1()
    End Sub
    Private Sub Katalog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Katalog.Click

        ' ZwCAD runtime exceptions from Katalogseite are swallowed with no message; any other
        ' exception is raised to the caller.
        Try
            Katalogseite(Tab_SC.Text)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub
    Private Sub Klemmlänge_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Klemmlänge.TextChanged
        ' Rounds to 3 decimals, e.g. 12.34567 becomes 12.346. Assigning the same text again raises
        ' no further TextChanged. The text is parsed with the current culture's decimal separator.
        If AllLoaded = True And AllLoaded2 = True Then
            Dim Wert As Double
            ' Text that does not parse leaves TryParse False, so the field keeps whatever was
            ' typed.
            If Double.TryParse(Klemmlänge.Text, Wert) AndAlso Math.Round(Wert, 3) <> Wert Then Klemmlänge.Text = Math.Round(Wert, 3) '3 Stellen hinter dem Komma
        End If
    End Sub
    Private Sub Label1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label1.DoubleClick
        eseg()
    End Sub
    Private Sub ListView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView.Click
        ' CheckZeroPoint can block selection in the list just as it blocks drawing.
        If CheckZeroPoint() Then _
                                      Exit Sub
        Listview1()
        ' InStr returns a 1-based position, so the test is met only when "HV" appears after the
        ' first character. For example, "M12 HV" gives 5 and passes, while a text that starts with
        ' "HV" gives 1 and fails. HVGarnitur then also needs the head surface to be exactly
        ' "feuerverzinkt".
        If InStr(1, (Text_Kopf.Text), "HV") > 1 Then
            If oberflkopf.Text = "feuerverzinkt" Then
                HVGarnitur()
            End If
        End If
    End Sub
    Private Sub Material_M_1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_M_1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then Material_M_1N()
    End Sub
    Private Sub Material_M_2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_M_2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then Material_M_2N()
    End Sub
    Private Sub Material_S_o1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_S_o1.SelectedIndexChanged
        ' For each upper and lower part, the surface routine runs after the material routine, so
        ' it works with the material just set.
        If AllLoaded = True And AllLoaded2 = True Then Material_S_o1N() : oberfl_S_o1N()
    End Sub
    Private Sub Material_S_o2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_S_o2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then Material_S_o2N() : oberfl_S_o2N()
    End Sub
    Private Sub Material_S_u1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_S_u1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then Material_S_u1N() : oberfl_S_u1N()
    End Sub
    Private Sub Material_S_u2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Material_S_u2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then Material_S_u2N() : oberfl_S_u2N()
    End Sub
    Private Sub MaterialKopf_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MaterialKopf.SelectedIndexChanged
        ' The head material is first applied to the head with MaterialKopfN(False). It is then
        ' copied into each checked part whose list contains a matching entry.
        If AllLoaded = True And AllLoaded2 = True Then
            MaterialKopfN(False)
            Dim i, j As Object
            ' The candidates run from exact to general. For the head "Stahl 8.8" they are "Stahl
            ' 8.8", "Stahl" and "Stahl 8". For a head text without "Stahl", all three are the same
            ' text.
            Dim MyS_M(2) As String
            MyS_M(0) = MaterialKopf.Text 'Kopf auf jeden Fall
            MyS_M(1) = MaterialKopf.Text
            MyS_M(2) = MaterialKopf.Text
            If InStr(1, MaterialKopf.Text, "Stahl") > 0 Then MyS_M(1) = "Stahl"
            If InStr(1, MaterialKopf.Text, "Stahl 8") > 0 Then MyS_M(2) = "Stahl 8"
            If Check_S_o1.CheckState = System.Windows.Forms.CheckState.Checked Then
                'MaterialKopf vor Mutter
                For j = 0 To 2 Step 1
                    For i = 0 To Material_S_o1.Items.Count - 1
                        If Material_S_o1.Items.Item(i).ToString = MyS_M(j) Then
                            Material_S_o1.Text = MyS_M(j)
                            Material_S_o1N()
                            oberfl_S_o1N()
                        End If
                    Next i
                Next
            End If
            If Check_S_o2.CheckState = System.Windows.Forms.CheckState.Checked Then
                For j = 0 To 2 Step 1
                    For i = 0 To Material_S_o2.Items.Count - 1
                        If Material_S_o2.Items.Item(i).ToString = MyS_M(j) Then
                            Material_S_o2.Text = MyS_M(j)
                            Material_S_o2N()
                            oberfl_S_o2N()
                        End If
                    Next i
                Next
            End If
            If Check_S_u1.CheckState = System.Windows.Forms.CheckState.Checked Then
                For j = 0 To 2 Step 1
                    For i = 0 To Material_S_u1.Items.Count - 1
                        If Material_S_u1.Items.Item(i).ToString = MyS_M(j) Then
                            Material_S_u1.Text = MyS_M(j)
                            Material_S_u1N()
                            oberfl_S_u1N()
                        End If
                    Next i
                Next
            End If
            If Check_S_u2.CheckState = System.Windows.Forms.CheckState.Checked Then
                For j = 0 To 2 Step 1
                    For i = 0 To Material_S_u2.Items.Count - 1
                        If Material_S_u2.Items.Item(i).ToString = MyS_M(j) Then
                            Material_S_u2.Text = MyS_M(j)
                            Material_S_u2N()
                            oberfl_S_u2N()
                        End If
                    Next i
                Next
            End If
            If Check_M_1.CheckState = System.Windows.Forms.CheckState.Checked Then
                For j = 0 To 2 Step 1
                    For i = 0 To Material_M_1.Items.Count - 1
                        If Material_M_1.Items.Item(i).ToString = MyS_M(j) Then
                            Material_M_1.Text = MyS_M(j)
                            Material_M_1N()
                            oberfl_M_1N()
                        End If
                    Next i
                Next
            End If
            ' For this part the first pass matches any item that contains a candidate and takes
            ' the item's full text. An empty head text is contained in every item, so each item is
            ' applied and the last one remains.
            If Check_M_2.CheckState = System.Windows.Forms.CheckState.Checked Then
                For j = 0 To 2 Step 1
                    For i = 0 To Material_M_2.Items.Count - 1
                        If Material_M_2.Items.Item(i).ToString.IndexOf(MyS_M(j)) > -1 Then
                            Material_M_2.Text = Material_M_2.Items.Item(i).ToString
                            Material_M_2N()
                            oberfl_M_2N()
                        End If
                    Next i
                Next
                ' The second pass accepts exact matches only, so an exact item, where one exists,
                ' replaces whatever the substring pass selected last.
                For j = 0 To 2 Step 1
                    For i = 0 To Material_M_2.Items.Count - 1
                        If Material_M_2.Items.Item(i).ToString = MyS_M(j) Then
                            Material_M_2.Text = MyS_M(j)
                            Material_M_2N()
                            oberfl_M_2N()
                        End If
                    Next i
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' This has no Handles clause, so it runs only when some code calls it.
    ''' </summary>
    Private Sub Navigator_click()
        NavigatorN()
    End Sub
    Private Sub nenncombo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo.TextChanged
    End Sub
    Private Sub nenncombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo.SelectedIndexChanged
        ' Only AllLoaded is tested here. LengthErr is reset before nenncombo_Clickn, so each new
        ' size choice starts without a length error.
        If AllLoaded = True Then
            LengthErr = False
            nenncombo_Clickn()
        End If
    End Sub
    Private Sub nenncombo_S_o1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_S_o1.SelectedIndexChanged
        ' From here each size and surface handler only forwards to its part routine, and only once
        ' both load flags are True.
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_S_o1N()
    End Sub
    Private Sub nenncombo_S_o2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_S_o2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_S_o2N()
    End Sub
    Private Sub nenncombo_S_u1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_S_u1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_S_u1N()
    End Sub
    Private Sub nenncombo_S_u2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_S_u2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_S_u2N()
    End Sub
    Private Sub nenncombo_M_1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_M_1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_M_1N()
    End Sub
    Private Sub nenncombo_M_2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nenncombo_M_2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then nenncombo_M_2N()
    End Sub
    Private Sub oberfl_S_o1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_S_o1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_S_o1N()
    End Sub
    Private Sub oberfl_S_o2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_S_o2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_S_o2N()
    End Sub
    Private Sub oberfl_S_u1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_S_u1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_S_u1N()
    End Sub
    Private Sub oberfl_S_u2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_S_u2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_S_u2N()
    End Sub
    Private Sub oberfl_M_1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_M_1.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_M_1N()
    End Sub
    Private Sub oberfl_M_2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oberfl_M_2.SelectedIndexChanged
        If AllLoaded = True And AllLoaded2 = True Then oberfl_M_2N()
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so event handlers attach to whatever ZcadApplication instance is
    ''' assigned to this field.
    ''' </summary>
    Public WithEvents AutoCAD As ZWCAD.ZcadApplication
    ''' <summary>
    ''' Also WithEvents, so its handlers move to any CADEvents object assigned later.
    ''' </summary>
    Public WithEvents cev As CADEvents
End Class
