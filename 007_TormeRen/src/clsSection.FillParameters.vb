' Maps a drawing's 22 raw parameter values to substitute texts and keeps the control's direction,
' dimension and alignment options consistent. fill_parameters reads the first row of the
' DrawingList table, looks each ParamN value up in the first table of m_dts_ParamStringTable, and
' stores either the matching SubValue or the raw value in m_str_Parameters. The event handlers
' treat H_down with V_links, and H_up with V_rechts, as linked pairs: checking one checks its
' partner, unchecks the other pair, and shows only that pair's buttons. Because setting Checked
' raises CheckedChanged, these handlers run nested inside one another and also write SLDirections
' and ind. Separate handlers keep RadioButton1_Achse and RadioButton2_Licht opposite, enable them
' from chkDimensions, and keep CentreAlign and BottomAlign opposite.
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

#Region " private Variablen "

#End Region

    ''' <summary>
    ''' Requires DrawingList to have a row 0 with columns Param1 to Param22, m_dts_ParamStringTable
    ''' to have a table 0 with ParamNr, ParamValue and SubValue, and m_str_Parameters to allow index
    ''' (0, 22); otherwise indexing throws. Example: if Param3 is A'B, the filter becomes ParamNr=3
    ''' AND ParamValue='A''B'; a row with SubValue X gives m_str_Parameters(0, 3) = X, and with no
    ''' such row it is A'B.
    ''' </summary>
    Private Sub fill_parameters()
        ' ipar never changes, so only the first DrawingList row is read and only row 0 of
        ' m_str_Parameters is filled; column 0 of that row is never written here.
        Dim ipar As Integer = 0

        ' Each block reuses dRows for the rows of the lookup table whose ParamNr is the
        ' parameter's number and whose ParamValue equals that parameter's text. The & "" turns a
        ' DBNull value into an empty string before Replace, and doubling single quotes keeps the
        ' value a single literal inside the Select filter.
        Dim dRows() As DataRow


        'read parameterstring
        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param1") & "").Replace("'", "''") & "'")
        ' When several lookup rows match, the first returned row's SubValue wins; with no match
        ' the raw value is kept, so m_str_Parameters always holds text for every one of the 22
        ' slots.
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 1) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 1) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param1") & ""
        End If

        dRows = Nothing

        ' Same lookup as for Param1; ParamNr in the filter and the column index in
        ' m_str_Parameters must stay equal to the ParamN column number, or values land in the
        ' wrong slot.
        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param2") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 2) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 2) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param2") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param3") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 3) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 3) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param3") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param4") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 4) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 4) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param4") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param5") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 5) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 5) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param5") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param6") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 6) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 6) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param6") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param7") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 7) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 7) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param7") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param8") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 8) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 8) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param8") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param9") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 9) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 9) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param9") & ""
        End If

        dRows = Nothing

        ' From here ParamNr has two digits; the filter compares it as a number, so ParamNr=10 does
        ' not also match 1.
        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param10") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 10) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 10) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param10") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param11") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 11) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 11) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param11") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param12") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 12) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 12) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param12") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param13") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 13) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 13) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param13") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param14") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 14) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 14) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param14") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param15") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 15) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 15) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param15") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param16") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 16) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 16) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param16") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param17") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 17) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 17) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param17") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param18") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 18) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 18) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param18") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param19") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 19) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 19) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param19") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param20") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 20) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 20) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param20") & ""
        End If

        dRows = Nothing

        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param21") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 21) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 21) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param21") & ""
        End If

        dRows = Nothing

        ' Param22 is the last column read, so m_str_Parameters needs a second dimension of at
        ' least 23 entries (0 to 22).
        dRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param22") & "").Replace("'", "''") & "'")
        If dRows.Length > 0 Then
            m_str_Parameters(ipar, 22) = dRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(ipar, 22) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(ipar).Item("Param22") & ""
        End If

        dRows = Nothing

    End Sub

    ''' <summary>
    ''' Keeps the two options opposite even when they sit in different containers. Setting
    ''' RadioButton2_Licht.Checked raises its handler, which sets this button back to the value it
    ''' already has; a WinForms Checked setter raises no event for an unchanged value, so the calls
    ''' stop after one round.
    ''' </summary>
    Private Sub RadioButton1_Achse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1_Achse.CheckedChanged
        If RadioButton1_Achse.Checked Then
            RadioButton2_Licht.Checked = False
        Else
            RadioButton2_Licht.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the Achse handler; either one keeps the pair in opposite states no matter which
    ''' one the user changes.
    ''' </summary>
    Private Sub RadioButton2_Licht_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2_Licht.CheckedChanged
        If RadioButton2_Licht.Checked Then
            RadioButton1_Achse.Checked = False
        Else
            RadioButton1_Achse.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Disabling leaves the Achse/Licht choice untouched, so it comes back unchanged when the box
    ''' is checked again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDimensions.CheckedChanged
        If chkDimensions.Checked = True Then
            RadioButton1_Achse.Enabled = True
            RadioButton2_Licht.Enabled = True
        Else
            RadioButton1_Achse.Enabled = False
            RadioButton2_Licht.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs both when H_down becomes checked and when it becomes unchecked, so SLDirections and ind
    ''' are written in both cases. The linked work runs only on checking: it checks V_links, hides
    ''' the H_up and V_rechts buttons, and unchecks H_up and V_rechts, which raises their handlers
    ''' inside this one.
    ''' </summary>
    Private Sub RadioButton_H_down_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_H_down.CheckedChanged
        SLDirections = True
        If RadioButton_H_down.Checked = True Then
            Button_H_down.Visible = True
            Button_H_up.Visible = False
            RadioButton_H_up.Checked = False
            RadioButton_V_links.Checked = True
            Button_V_links.Visible = True
            RadioButton_V_rechts.Checked = False
            Button_V_rechts.Visible = False

        End If
        ' ind is assigned after the nested handlers return, so the outermost handler's value is
        ' what remains; SLDirections, assigned first, can still be overwritten by nested handlers.
        ind = 0
    End Sub

    ''' <summary>
    ''' Counterpart of the H_down handler for the H_up/V_rechts pair: SLDirections False and ind 1.
    ''' Example: checking H_up while H_down is checked first runs the H_down handler (unchecked
    ''' branch, ind 0), then the V_rechts handler, and finally sets ind to 1 here.
    ''' </summary>
    Private Sub RadioButton_H_up_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_H_up.CheckedChanged
        SLDirections = False
        If RadioButton_H_up.Checked = True Then
            Button_H_up.Visible = True
            Button_H_down.Visible = False
            RadioButton_H_down.Checked = False
            RadioButton_V_rechts.Checked = True
            Button_V_rechts.Visible = True
            Button_V_links.Visible = False
            RadioButton_V_links.Checked = False
        End If
        ind = 1
    End Sub

    ''' <summary>
    ''' V_rechts belongs with H_up, so checking it forces H_up on and H_down off and shows only the
    ''' H_up and V_rechts buttons; ind ends as 1.
    ''' </summary>
    Private Sub RadioButton_V_rechts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_V_rechts.CheckedChanged
        SLDirections = False
        If RadioButton_V_rechts.Checked = True Then
            Button_V_links.Visible = False
            Button_V_rechts.Visible = True
            RadioButton_V_links.Checked = False
            RadioButton_H_up.Checked = True
            Button_H_up.Visible = True
            RadioButton_H_down.Checked = False
            Button_H_down.Visible = False
        End If
        ind = 1
    End Sub

    ''' <summary>
    ''' V_links belongs with H_down, so checking it forces H_down on and H_up off and shows only the
    ''' H_down and V_links buttons; ind ends as 0.
    ''' </summary>
    Private Sub RadioButton_V_links_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_V_links.CheckedChanged
        SLDirections = True
        If RadioButton_V_links.Checked = True Then
            Button_V_links.Visible = True
            Button_V_rechts.Visible = False
            RadioButton_V_rechts.Checked = False
            RadioButton_H_down.Checked = True
            Button_H_down.Visible = True
            Button_H_up.Visible = False
            RadioButton_H_up.Checked = False
        End If
        ind = 0
    End Sub

    ''' <summary>
    ''' The two flags are always set to opposite values, so code reading them sees exactly one
    ''' alignment active.
    ''' </summary>
    Private Sub CheckBox_zentrieren_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_zentrieren.CheckedChanged
        If CheckBox_zentrieren.Checked = True Then
            CentreAlign = True
            BottomAlign = False
        Else
            BottomAlign = True
            CentreAlign = False
        End If
    End Sub

    ''' <summary>
    ''' The visible button marks the current direction, and clicking it switches to the other pair.
    ''' Here down becomes up: the Checked changes raise the H_down and H_up handlers, which repeat
    ''' the visibility work and set ind to 1.
    ''' </summary>
    Private Sub Button_H_down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_H_down.Click
        Button_H_down.Visible = False
        Button_H_up.Visible = True
        RadioButton_H_down.Checked = False
        RadioButton_H_up.Checked = True
        Button_V_rechts.Visible = True
        Button_V_links.Visible = False
        RadioButton_V_rechts.Checked = True
        RadioButton_V_links.Checked = False
    End Sub

    ''' <summary>
    ''' Switches from the up pair back to the down pair; the raised radio handlers leave ind at 0.
    ''' </summary>
    Private Sub Button_H_up_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_H_up.Click
        Button_H_down.Visible = True
        Button_H_up.Visible = False
        RadioButton_H_down.Checked = True
        RadioButton_H_up.Checked = False
        Button_V_rechts.Visible = False
        Button_V_links.Visible = True
        RadioButton_V_rechts.Checked = False
        RadioButton_V_links.Checked = True
    End Sub

    ''' <summary>
    ''' Clicking the V_links button moves to the V_rechts/H_up pair, the same result as clicking
    ''' Button_H_down.
    ''' </summary>
    Private Sub Button_V_links_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_V_links.Click
        Button_V_rechts.Visible = True
        Button_V_links.Visible = False
        RadioButton_V_rechts.Checked = True
        RadioButton_V_links.Checked = False
        Button_H_down.Visible = False
        Button_H_up.Visible = True
        RadioButton_H_down.Checked = False
        RadioButton_H_up.Checked = True
    End Sub

    ''' <summary>
    ''' Clicking the V_rechts button moves to the V_links/H_down pair, the same result as clicking
    ''' Button_H_up.
    ''' </summary>
    Private Sub Button_V_rechts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_V_rechts.Click
        Button_V_rechts.Visible = False
        Button_V_links.Visible = True
        RadioButton_V_rechts.Checked = False
        RadioButton_V_links.Checked = True
        Button_H_down.Visible = True
        Button_H_up.Visible = False
        RadioButton_H_down.Checked = True
        RadioButton_H_up.Checked = False
    End Sub
End Class
