' Creates or edits a layout format stored in the shared plugin DataSet, as one parent FORM row
' plus child rows linked to it through IDF. On load the form sets its language, then either clears
' the fields or fills them from the parent row whose ID is ActiveItem.Tag and from its Border,
' Template, Page and Short child rows. Picking a template drawing opens or activates it in the
' running ZWCAD instance and lists its plot configurations as page choices. On OK, new formats are
' checked for a unique name first. SaveSettings then writes the parent row and the four child
' rows, calling UpdateDbChanges in between.
Imports TELVOVAN.Converters
Imports TELVOVAN.Base.MBAXData
Imports System.IO
Imports System.Runtime.InteropServices
Imports CalneRex.clsLayouts


Public Class frmFormats

#Region "Attributes"
    ''' <summary>
    ''' Set from clsDbTools.dsPluginData in Load, before LoadValues, CheckNameUsed or SaveSettings
    ''' read it. Table 0 holds both parent FORM rows and child rows that point to a parent through
    ''' IDF.
    ''' </summary>
    Dim dsOptions As DataSet
    ''' <summary>
    ''' Callers set this before showing the form: True creates a new format, False edits the one in
    ''' ActiveItem.
    ''' </summary>
    Public ModeNew As Boolean = True
    ''' <summary>
    ''' Only read when ModeNew is False, and its Tag must hold the ID of the parent FORM row.
    ''' </summary>
    Public ActiveItem As ListViewItem = Nothing
    Dim txFormName As String = "This name is already used, must be unique"
    Dim frmlanguage As ANT_Trans.transLang

#End Region

    ''' <summary>
    ''' If the name is taken, nothing happens and the dialog stays open. If SaveSettings throws, it
    ''' has already shown the error, so the dialog also stays open without a result.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If CheckNameUsed() = False Then
            Try
                SaveSettings()
            Catch ex As Exception
                Exit Sub
            End Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Reads the language index from the current user's registry. An empty value keeps the existing
    ''' Lang before the translation layer is set up for this form.
    ''' </summary>
    Private Sub frmFormats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sLang As String
        frmlanguage = New ANT_Trans.transLang
        hp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)

        hp.SetHelpKeyword(Me, "Format")

        sLang = ANT_CheckReg.basRegistry.read_value(ANT_CheckReg.basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Translations\Language")
        If sLang <> "" Then Lang = Convert.ToInt16(sLang)

        frmlanguage.Init(Lang, Me, xmlpath)

        dsOptions = clsDbTools.dsPluginData
        If ModeNew = False Then
            LoadValues()
        Else
            ClearFrame()
        End If
        Me.BringToFront()
    End Sub

#Region "Support"
    Private Sub ClearFrame()
        TextBoxName.Text = ""
        TextBoxBorder.Text = ""
    End Sub

    ''' <summary>
    ''' Only the first row of each lookup is used. A child row that is missing or holds DBNull
    ''' leaves its control as it was.
    ''' </summary>
    Private Sub LoadValues()
        Dim ID As Integer
        ID = ActiveItem.Tag

        Dim rowsD() As DataRow
        rowsD = dsOptions.Tables(0).Select("ID=" & ID)

        Try
            If rowsD.Count > 0 Then

                'Frame
                TextBoxName.Text = rowsD(0)("Item")
                'Borders
                Dim rows0() As DataRow
                Dim rows1() As DataRow
                Dim rows2() As DataRow
                Dim rows3() As DataRow
                Dim stemp As String

                rows0 = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Border' and IDF=" & ID)
                If rows0.Count > 0 Then
                    If Not IsDBNull(rows0(0)("ValChar")) Then
                        TextBoxBorder.Text = rows0(0)("ValChar")
                    End If

                End If

                rows2 = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Template' and IDF=" & ID)
                If rows2.Count > 0 Then
                    If Not IsDBNull(rows2(0)("ValChar")) Then
                        stemp = rows2(0)("ValChar")
                        ' Placeholders become real folders. For example, "%programdata%\a.dwg"
                        ' becomes the common application data path followed by \a.dwg.
                        ' SaveSettings later stores this expanded text, not the placeholder form.
                        stemp = Replace(stemp, "%programdata%", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
                        stemp = Replace(stemp, "%templates%", Environment.GetFolderPath(Environment.SpecialFolder.CommonTemplates))
                        TextBoxTemplateFile.Text = stemp
                    End If

                End If

                ' The page list must be filled before the stored page is selected, because
                ' SelectedItem can only pick an existing entry. Filling it selects the first page,
                ' but this does not overwrite the name, because the name box is already set.
                FillComboPages()

                rows1 = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Page' and IDF=" & ID)
                If rows1.Count > 0 Then
                    If Not IsDBNull(rows1(0)("ValChar")) Then
                        ComboBoxPages.SelectedItem = rows1(0)("ValChar")
                    End If

                End If

                rows3 = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Short' and IDF=" & ID)
                If rows3.Count > 0 Then
                    If Not IsDBNull(rows3(0)("ValChar")) Then
                        TextBoxShortname.Text = rows3(0)("ValChar")
                    End If

                End If
            End If
        Catch ex As Exception
            MsgBox("LoadValues: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' If OpenFile returns an empty result, the box is cleared and the page list is left as it was.
    ''' </summary>
    Private Sub ButtonTemplateSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTemplateSelect.Click
        Dim stemp As String
        stemp = OpenFile("", ".dwg")
        TextBoxTemplateFile.Text = stemp
        If stemp <> "" Then
            FillComboPages()
        End If
    End Sub

    ''' <summary>
    ''' The border path is stored as given, with no check that the file exists.
    ''' </summary>
    Private Sub ButtonBorder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBorder.Click
        Dim stemp As String
        stemp = OpenFile("", ".dwg")
        TextBoxBorder.Text = stemp
    End Sub


    ''' <summary>
    ''' Both name boxes share this handler, but only the main name decides whether OK is enabled.
    ''' </summary>
    Private Sub TextBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged, TextBoxShortname.TextChanged
        If TextBoxName.Text = "" Then
            OK_Button.Enabled = False
        Else
            OK_Button.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Only new formats are checked, so renaming an existing format to a taken name passes. Single
    ''' quotes are doubled for the filter, so Bob's becomes 'Bob''s'.
    ''' </summary>
    Private Function CheckNameUsed() As Boolean
        If ModeNew Then
            Dim rows() As DataRow
            rows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM' and Item = '" & Replace(TextBoxName.Text, "'", "''") & "'")
            If rows.Count > 0 Then
                MsgBox(txFormName)
                Return True
            End If
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' In new mode the parent row is added and committed first. It is then found again by name so
    ''' its ID can be read and used as IDF for the child rows.
    ''' </summary>
    Private Sub SaveSettings()
        Dim rows() As DataRow
        Dim rowF As DataRow

        Try
            If ModeNew = True Then
                rowF = dsOptions.Tables(0).NewRow
                rowF("Plugin") = "Layoutmanager"
                rowF("Allocation") = "FORM"
                rowF("Item") = TextBoxName.Text
                dsOptions.Tables(0).Rows.Add(rowF)

                clsDbTools.UpdateDbChanges()

                rows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'FORM' and Item = '" & Replace(TextBoxName.Text, "'", "''") & "'")
            Else
                ' In edit mode the parent row is found by the ID held in the list item's Tag, and
                ' only its name is changed here.
                rows = dsOptions.Tables(0).Select("ID=" & ActiveItem.Tag)

                If rows.Count > 0 Then
                    rows(0)("Item") = TextBoxName.Text
                End If
            End If

            ' If no parent row was found, nothing else is written and no second commit happens.
            If rows.Count > 0 Then

                Dim rowT As DataRow = Nothing
                Dim rowP As DataRow = Nothing
                Dim rowB As DataRow = Nothing
                Dim rowSh As DataRow = Nothing

                ' A new format always gets exactly four child rows: Template, Page, Border and
                ' Short. An edit looks up the existing ones by IDF instead and adds any that are missing.
                If ModeNew = True Then
                    rowT = dsOptions.Tables(0).NewRow
                    dsOptions.Tables(0).Rows.Add(rowT)
                    rowP = dsOptions.Tables(0).NewRow
                    dsOptions.Tables(0).Rows.Add(rowP)
                    rowB = dsOptions.Tables(0).NewRow
                    dsOptions.Tables(0).Rows.Add(rowB)
                    rowSh = dsOptions.Tables(0).NewRow
                    dsOptions.Tables(0).Rows.Add(rowSh)
                Else
                    'Initialize refences
                    Dim rowsT() As DataRow
                    Dim rowsP() As DataRow
                    Dim rowsB() As DataRow
                    Dim rowsS() As DataRow
                    rowsT = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Template' and IDF=" & ActiveItem.Tag)
                    If rowsT.Count > 0 Then
                        rowT = rowsT(0)
                    Else
                        rowT = dsOptions.Tables(0).NewRow
                        dsOptions.Tables(0).Rows.Add(rowT)
                    End If
                    rowsP = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Page' and IDF=" & ActiveItem.Tag)
                    If rowsP.Count > 0 Then
                        rowP = rowsP(0)
                    Else
                        rowP = dsOptions.Tables(0).NewRow
                        dsOptions.Tables(0).Rows.Add(rowP)
                    End If
                    rowsB = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Border' and IDF=" & ActiveItem.Tag)
                    If rowsB.Count > 0 Then
                        rowB = rowsB(0)
                    Else
                        rowB = dsOptions.Tables(0).NewRow
                        dsOptions.Tables(0).Rows.Add(rowB)
                    End If
                    rowsS = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Item like 'Short' and IDF=" & ActiveItem.Tag)
                    If rowsS.Count > 0 Then
                        rowSh = rowsS(0)
                    Else
                        rowSh = dsOptions.Tables(0).NewRow
                        dsOptions.Tables(0).Rows.Add(rowSh)
                    End If

                End If

                ' Every child row is linked to this parent ID, and its Plugin and Item values are
                ' overwritten so that existing and newly added rows end up in the same shape.
                Dim idFrame As Integer = rows(0)("ID")

                rowT("Plugin") = "Layoutmanager"
                rowT("IDF") = idFrame
                rowT("Item") = "Template"
                rowT("ValChar") = TextBoxTemplateFile.Text

                rowP("Plugin") = "Layoutmanager"
                rowP("IDF") = idFrame
                rowP("Item") = "Page"
                rowP("ValChar") = ComboBoxPages.Text

                rowB("Plugin") = "Layoutmanager"
                rowB("IDF") = idFrame
                rowB("Item") = "Border"
                rowB("ValChar") = TextBoxBorder.Text

                rowSh("Plugin") = "Layoutmanager"
                rowSh("IDF") = idFrame
                rowSh("Item") = "Short"
                rowSh("ValChar") = TextBoxShortname.Text

                ' The second commit stores the child rows and, in edit mode, the renamed parent.
                clsDbTools.UpdateDbChanges()

            End If

        Catch ex As Exception
            ' The error is rethrown after the message so that OK_Button_Click skips closing the
            ' dialog.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Compares full paths case-insensitively and activates the first open drawing that matches.
    ''' Otherwise it opens the file. As a side effect, Common.AcDoc is left on the last document
    ''' checked. Any exception gives False.
    ''' </summary>
    Private Function StartFile(ByVal Drawing As String) As Boolean
        Try

            For i As Integer = 0 To Common.Acad.Documents.Count - 1
                Common.AcDoc = Common.Acad.Documents(i)

                If Common.AcDoc.FullName.ToString.ToLower = Drawing.ToLower Then
                    Common.AcDoc.Activate()
                    Return True

                End If
            Next i
            Common.Acad.Documents.Open(Drawing, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An empty template path leaves the list untouched. A path to a missing file leaves the list
    ''' empty. Reading ActiveDocument relies on StartFile having made the template the active
    ''' document.
    ''' </summary>
    Private Sub FillComboPages()
        Dim acPlots As Object
        Dim doc As ZWCAD.ZcadDocument
        If TextBoxTemplateFile.Text = "" Then Exit Sub
        ComboBoxPages.Items.Clear()
        Dim fi As New FileInfo(TextBoxTemplateFile.Text)
        If fi.Exists Then

            ' Attaches to an already running ZWCAD instance rather than starting a new one.
            Acad = GetObject(, "ZWCAD+.Application")
            If StartFile(fi.FullName) = False Then Exit Sub

            ' Errors while listing plot configurations are ignored, so the list keeps whatever
            ' names were added before the failure.
            Try
                doc = Acad.ActiveDocument

                For Each acPlots In doc.PlotConfigurations

                    ComboBoxPages.Items.Add(acPlots.Name)

                Next
            Catch ex As Exception

            End Try


        End If

        ' Selecting the first page fires SelectedIndexChanged, which may fill in an empty name.
        If ComboBoxPages.Items.Count > 0 Then
            ComboBoxPages.SelectedIndex = 0
        End If
        ' Pulls the dialog back in front, because activating or opening the drawing can move focus
        ' to ZWCAD.
        Me.BringToFront()
        Me.Activate()

    End Sub

    ''' <summary>
    ''' Uses the chosen page name as the default format name, but only while the name box is still
    ''' empty.
    ''' </summary>
    Private Sub ComboBoxPages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxPages.SelectedIndexChanged
        If ComboBoxPages.Text <> "" Then

            If TextBoxName.Text = "" Then
                TextBoxName.Text = ComboBoxPages.Text
            End If
        End If

    End Sub
#End Region
End Class
