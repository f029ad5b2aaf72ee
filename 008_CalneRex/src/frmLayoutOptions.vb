' Options dialog for a small mode. On load it reads the mode flag from the current user's registry
' and shows a three-part info text. When the mode is on, it adds a settings tab hosting
' ctrlMainOptions; otherwise it drops the second tab. Toggling the check box updates LiteMode and
' writes the flag back at once, while OK and Cancel only set DialogResult and close.
Imports MBA_Lib.DataEntities

Public Class frmLayoutOptions

    ''' <summary>
    ''' Mirrors the check box state and is public, so the opener can read it after the dialog
    ''' closes.
    ''' </summary>
    Public LiteMode As Boolean = False
    Private txInfo1 As String = "Falls Sie den Projektmanager mit der Zeichnungsverwaltung verwenden, schalten Sie den Small-Modus bitte NICHT ein."
    Private txInfo2 As String = "Small-Modus AUS: Alle Einstellungen werden im Projektmanager vorgenommen und die Daten in die zentrale Datenbank gespeichert."
    Private txInfo3 As String = "Small-Modus EIN: Alle Einstellungen und Daten werden nur im aktuellen Arbeitsordner gespeichert, eingeschränker Leistungsumfang."
    Private txSettings As String = "Settings"

    Private Sub frmLayoutOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim value As String

        LabelInfo.Text = txInfo1 & vbNewLine & vbNewLine & txInfo2 & vbNewLine & vbNewLine & txInfo3

        'Hilfe
        hp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Options")

        value = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode")

        ' The comparison ignores case, so "True" written by Boolean.ToString in the check-box
        ' handler matches. Setting Checked here raises CheckedChanged, which writes the flag
        ' again.
        If value.ToLower = "true" Then
            CheckBoxLTMode.Checked = True
            LiteMode = True
            ' The tab is added only while the single designer tab exists, which prevents
            ' duplicates. With one tab, the names become "Tab2" and "Ctrl2".
            If TabControl1.TabPages.Count = 1 Then

                Dim tabMainOption As TabPage
                Dim ctrlLayoutOpt As ctrlMainOptions
                tabMainOption = New TabPage()
                tabMainOption.Name = "Tab" & (TabControl1.TabPages.Count + 1).ToString
                tabMainOption.Text = txSettings
                ctrlLayoutOpt = New ctrlMainOptions
                With New ANT_Trans.transLang
                    .Init(Lang, ctrlLayoutOpt, xmlpath)
                    .Dispose()
                End With

                ctrlLayoutOpt.Name = "Ctrl" & (TabControl1.TabPages.Count + 1).ToString
                ctrlLayoutOpt.Dock = System.Windows.Forms.DockStyle.Fill
                tabMainOption.Controls.Add(ctrlLayoutOpt)
                TabControl1.TabPages.Add(tabMainOption)
            End If

        Else

            ' With small mode off, only the page at index 1 is removed.
            If TabControl1.TabPages.Count > 1 Then
                TabControl1.TabPages.Remove(TabControl1.TabPages(1))
            End If

        End If
    End Sub


    Private Sub CheckBoxLTMode_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLTMode.CheckedChanged

        If CheckBoxLTMode.Checked = True Then
            LiteMode = True
        Else
            LiteMode = False
        End If

        ' Setze den Wert in die Registry
        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode", LiteMode.ToString)

    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs) Handles btnEscape.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

End Class
