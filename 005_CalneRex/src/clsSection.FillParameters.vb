' Resolves the drawing-list parameters for a section and keeps the direction, alignment and
' dimension controls of this user control in step with each other. fill_parameters reads the first
' DrawingList row of m_dts_DrawingListDWGBMP and, for each of Param1 to Param22, replaces the raw
' value with a substitute from m_dts_ParamStringTable when one is defined, storing the result in
' m_str_Parameters. The event handlers couple controls in pairs: RadioButton1_Achse and
' RadioButton2_Licht exclude each other, RadioButton_H_down goes with RadioButton_V_links, and
' RadioButton_H_up goes with RadioButton_V_rechts. Each of the four direction buttons flips both
' pairs at once. Setting a radio button's Checked raises its CheckedChanged handler, so one click
' cascades through several handlers, which also write the shared fields SLDirections, ind,
' CentreAlign and BottomAlign.
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Fills m_str_Parameters(0, 1) to m_str_Parameters(0, 22) from the DrawingList row. Each slot
    ''' gets the SubValue of the first ParamStringTable row whose ParamNr equals the slot number and
    ''' whose ParamValue equals the raw cell text. If no row matches, the slot gets the raw text
    ''' itself. m_str_Parameters must allow a second index of at least 22, and the DrawingList table
    ''' must contain Param1 to Param22 columns.
    ''' </summary>
    Private Sub fill_parameters()
        ' row stays 0 throughout, so only the first DrawingList row is read and only row 0 of
        ' m_str_Parameters is written. An empty DrawingList table makes the first Rows(row) access
        ' throw.
        Dim row As Integer = 0
        ' Each filter doubles any single quote in the cell text, so the value stays inside the
        ' quoted literal of the DataTable expression. For example, Param3 holding 5'A gives
        ' ParamNr=3 AND ParamValue='5''A'. That filter then matches a row whose stored ParamValue
        ' is 5'A. The string comparison follows the table's CaseSensitive setting.
        Dim ca_selected() As DataRow
        'string parameter substitution
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param1") & "", "'", "''") & "'")
        ' An empty result means no substitute is defined. If several rows match, only the first
        ' one returned by Select is used.
        If ca_selected.Length > 0 Then
            ' The & "" turns a DBNull SubValue into an empty string, so a matching row with a null
            ' SubValue blanks the slot rather than falling back to the raw value.
            m_str_Parameters(row, 1) = ca_selected(0).Item("SubValue") & ""
        Else
            ' Fallback keeps the raw cell text. A null cell becomes an empty string, and that
            ' empty string was also the ParamValue searched for.
            m_str_Parameters(row, 1) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param1") & ""
        End If
        ca_selected = Nothing
        ' The same lookup repeats for every parameter number. Because ParamNr is part of the
        ' filter, one raw value can map to different substitutes in different slots, and a
        ' substitute defined for another number never applies here.
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param2") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 2) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 2) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param2") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param3") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 3) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 3) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param3") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param4") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 4) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 4) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param4") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param5") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 5) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 5) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param5") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param6") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 6) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 6) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param6") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param7") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 7) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 7) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param7") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param8") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 8) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 8) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param8") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param9") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 9) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 9) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param9") & ""
        End If
        ca_selected = Nothing
        ' From ParamNr 10 upward the filter is ParamNr=10, not a prefix, so ParamNr 1 rows are not
        ' picked up by Param10 through Param19.
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param10") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 10) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 10) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param10") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param11") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 11) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 11) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param11") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param12") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 12) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 12) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param12") & ""
        End If

        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param13") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 13) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 13) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param13") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param14") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 14) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 14) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param14") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param15") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 15) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 15) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param15") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param16") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 16) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 16) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param16") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param17") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 17) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 17) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param17") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param18") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 18) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 18) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param18") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param19") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 19) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 19) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param19") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param20") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 20) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 20) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param20") & ""
        End If
        ca_selected = Nothing
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param21") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 21) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 21) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param21") & ""
        End If
        ca_selected = Nothing
        ' Param22 is the last slot filled. Index 0 of the second dimension is never written by
        ' this method, so it keeps whatever value it had before.
        ca_selected = m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & Replace(m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param22") & "", "'", "''") & "'")
        If ca_selected.Length > 0 Then
            m_str_Parameters(row, 22) = ca_selected(0).Item("SubValue") & ""
        Else
            m_str_Parameters(row, 22) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(row).Item("Param22") & ""
        End If
        ca_selected = Nothing


    End Sub
    ''' <summary>
    ''' Keeps RadioButton1_Achse and RadioButton2_Licht opposite. Checking Achse unchecks Licht,
    ''' whose handler then sets Achse.Checked to True again. Achse is already True, so no further
    ''' event fires and the cascade stops after one round.
    ''' </summary>
    Private Sub RadioButton1_Achse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1_Achse.CheckedChanged
        If RadioButton1_Achse.Checked = True Then
            RadioButton2_Licht.Checked = False
        Else : RadioButton2_Licht.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the Achse handler. Unchecking Licht from code checks Achse, which sets Licht to
    ''' False, which it already is, so the two handlers settle with exactly one of the pair checked.
    ''' </summary>
    Private Sub RadioButton2_Licht_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2_Licht.CheckedChanged
        If RadioButton2_Licht.Checked = True Then
            RadioButton1_Achse.Checked = False
        Else : RadioButton1_Achse.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Enables the Achse/Licht pair only while chkDimensions is ticked. Disabling leaves their
    ''' Checked state untouched, so the previous choice reappears when the box is ticked again.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDimensions.CheckedChanged
        If chkDimensions.Checked = True Then
            RadioButton1_Achse.Enabled = True
            RadioButton2_Licht.Enabled = True
        Else : RadioButton1_Achse.Enabled = False
            RadioButton2_Licht.Enabled = False

        End If


    End Sub
    ''' <summary>
    ''' Runs on both checking and unchecking, like the other three direction handlers. SLDirections
    ''' and ind are assigned whatever the new state is, so after a cascade their values come from
    ''' the handler that assigned last.
    ''' </summary>
    Private Sub RadioButton_H_down_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_H_down.CheckedChanged

        SLDirections = True
        If RadioButton_H_down.Checked = True Then
            Button_H_down.Visible = True
            Button_H_up.Visible = False
            ' Unchecking H_up here raises the H_up handler, which writes SLDirections and ind
            ' before this handler continues.
            RadioButton_H_up.Checked = False

            ' Checking V_links pulls the vertical pair into the state that belongs with H_down. It
            ' also raises the V_links handler, which sets H_down.Checked to True again; that
            ' causes no new event because the value is unchanged.
            RadioButton_V_links.Checked() = True
            Button_V_links.Visible = True
            RadioButton_V_rechts.Checked = False
            Button_V_rechts.Visible = False
        End If
        ' H_down and V_links both set ind to 0 and SLDirections to True; H_up and V_rechts both
        ' set ind to 1 and SLDirections to False.
        ind = 0
    End Sub
    ''' <summary>
    ''' Mirror of the H_down handler for the H_up/V_rechts pairing. Only its visible button of each
    ''' pair is left showing while it is checked.
    ''' </summary>
    Private Sub RadioButton_H_up_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_H_up.CheckedChanged

        SLDirections = False
        If RadioButton_H_up.Checked = True Then
            Button_H_up.Visible = True
            Button_H_down.Visible = False
            RadioButton_H_down.Checked = False

            ' Raises the V_rechts handler, which in turn unchecks V_links and raises that handler
            ' before control returns here.
            RadioButton_V_rechts.Checked = True
            Button_V_rechts.Visible = True
            Button_V_links.Visible = False
            RadioButton_V_links.Checked = False
        End If
        ind = 1
    End Sub
    ''' <summary>
    ''' Selecting V_rechts forces H_up, so the horizontal and vertical choices always move together
    ''' rather than combining freely.
    ''' </summary>
    Private Sub RadioButton_V_rechts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_V_rechts.CheckedChanged
        SLDirections = False
        If RadioButton_V_rechts.Checked = True Then
            Button_V_links.Visible = False
            Button_V_rechts.Visible = True
            RadioButton_V_links.Checked = False

            ' Checking H_up raises its handler while this one is still running. That handler sets
            ' V_rechts.Checked to True, which is already the case.
            RadioButton_H_up.Checked = True
            Button_H_up.Visible = True
            RadioButton_H_down.Checked = False
            Button_H_down.Visible = False
        End If
        ind = 1
    End Sub
    ''' <summary>
    ''' Selecting V_links forces H_down; the counterpart of the V_rechts handler.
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
    ''' CentreAlign and BottomAlign are always written as opposites, so exactly one of them is True
    ''' after any change of CheckBox_zentrieren.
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
    ''' The visible button of each pair marks the current selection, and clicking it switches both
    ''' pairs to the other side. Here H_down/V_links becomes H_up/V_rechts. The Checked assignments
    ''' raise the radio handlers, which also update SLDirections and ind.
    ''' </summary>
    Private Sub Button_H_down_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_H_down.Click
        Button_H_down.Visible = False
        Button_H_up.Visible = True
        RadioButton_H_down.Checked = False
        RadioButton_H_up.Checked = True

        ' The vertical pair is switched as well, to V_rechts. This keeps it in the combination the
        ' radio handlers expect for H_up.
        Button_V_rechts.Visible = True
        Button_V_links.Visible = False
        RadioButton_V_rechts.Checked = True
        RadioButton_V_links.Checked = False

    End Sub
    ''' <summary>
    ''' Reverse of the H_down click: switches to H_down/V_links, going through the same
    ''' radio-handler cascade.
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
    ''' Clicking the vertical button moves to V_rechts and also to H_up, giving the same end state
    ''' as clicking Button_H_down.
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
    ''' Moves to V_links and H_down, giving the same end state as clicking Button_H_up.
    ''' </summary>
    Private Sub Button_V_rechts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_V_rechts.Click
        Button_V_rechts.Visible = False
        Button_V_links.Visible = True
        RadioButton_V_rechts.Checked = False
        RadioButton_V_links.Checked = True


        ' The horizontal pair is set last. By the time these lines run, the radio handlers raised
        ' by the V_links change have already applied the same values, so these assignments raise
        ' no new CheckedChanged events.
        Button_H_down.Visible = True
        Button_H_up.Visible = False
        RadioButton_H_down.Checked = True
        RadioButton_H_up.Checked = False

    End Sub

End Class
