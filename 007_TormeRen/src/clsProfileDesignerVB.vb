' Resolves the raw parameter values of drawing-list rows into display strings, and controls how
' the profile tree expands and collapses. fill_parameters reads Param1 to Param22 of one row of
' the "DrawingList" table in m_dts_DrawingListDWGBMP. It looks each value up by parameter number
' in the first table of m_dts_ParamStringTable and writes the match's SubValue, or the raw value
' when nothing matches, into m_str_Parameters for that row. The two tree handlers share LastNode:
' expanding a node collapses the remembered one, and collapsing a node whose first child's tag
' holds "DWG" and no "|" discards that node's children.
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Fills columns 1 to 22 of row a_int_Index of m_str_Parameters and never writes column 0.
    ''' a_int_Index must be a valid row of "DrawingList" and a valid first index of
    ''' m_str_Parameters, and the second dimension must reach at least 22. Otherwise an index
    ''' exception is thrown partway, leaving the earlier columns already written. Appending "" turns
    ''' a DBNull parameter into an empty string, so an empty value is looked up as ParamValue=''.
    ''' </summary>
    Private Sub fill_parameters(ByVal a_int_Index As Integer)
        Dim dataRows() As DataRow

        ' The raw value is inlined into a DataTable filter expression, so each single quote is
        ' doubled to keep the string literal closed. For example, Param1 = A'B gives the filter
        ' ParamNr=1 AND ParamValue='A''B'. Without the Replace, a quote in the data would end the
        ' literal early and Select would raise a syntax error instead of returning rows.
        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & "").Replace("'", "''") & "'")

        ' When several rows match the same number and value, only the first row Select returns is
        ' used. With no match, the display string falls back to the raw parameter itself.
        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 1) = dataRows(0).Item("SubValue") & ""
        Else
            ' The fallback keeps the unmapped value visible, so a parameter with no lookup entry
            ' still shows its stored text rather than blank.
            m_str_Parameters(a_int_Index, 1) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & ""
        End If

        dataRows = Nothing

        ' The same block repeats for parameters 2 to 22. Each copy must keep three numbers in
        ' step: the ParamNr in the filter, the ParamN column name, and the second index of
        ' m_str_Parameters. A mismatch silently stores one parameter's text in another's slot.
        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 2) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 2) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 3) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 3) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 4) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 4) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 5) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 5) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 6) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 6) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 7) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 7) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 8) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 8) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 9) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 9) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 10) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 10) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & ""
        End If

        dataRows = Nothing

        ' The ParamNr filter compares numerically. So ParamNr=11 matches only 11, never 1 or 110,
        ' whatever the column's stored type, provided it is numeric.
        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 11) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 11) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 12) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 12) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 13) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 13) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 14) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 14) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 15) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 15) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 16) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 16) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 17) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 17) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 18) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 18) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 19) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 19) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 20) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 20) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & ""
        End If

        dataRows = Nothing

        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 21) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 21) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & ""
        End If

        dataRows = Nothing

        ' Parameter 22 is the last one handled. Adding a Param23 column to the table has no effect
        ' until another block is added here and m_str_Parameters is sized for it.
        dataRows = m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & (m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & "").Replace("'", "''") & "'")

        If dataRows.Length > 0 Then
            m_str_Parameters(a_int_Index, 22) = dataRows(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 22) = m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & ""
        End If

        dataRows = Nothing

    End Sub

    ''' <summary>
    ''' Keeps at most one drawing group open at a time by collapsing the remembered LastNode before
    ''' recording a new one. Calling Collapse on the old node raises AfterCollapse for it, which is
    ''' where that node's children are discarded. The expanding node is then scrolled to the top of
    ''' the tree view.
    ''' </summary>
    Private Sub TreeViewProfile_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewProfile.AfterExpand
        ' LastNode is compared with the node now expanding, so only a previous group is
        ' collapsed and never the node now expanding.
        If Not LastNode Is Nothing AndAlso Not LastNode Is e.Node Then LastNode.Collapse()
        ' Only the first child is examined to classify the node, so the test assumes all children
        ' of a group carry the same kind of tag. A node with no children is never recorded.
        If e.Node.Nodes.Count > 0 Then
            ' A tag without "|" but containing "DWG" marks a drawing group. For example, the tag
            ' "DWG" qualifies, while "DWG|7" and "BMP" do not. A child with no tag converts to an
            ' empty string, gives 0 from both InStr calls, and is treated as not a drawing group.
            If InStr(e.Node.Nodes.Item(0).Tag, "|") = 0 Then
                If InStr(e.Node.Nodes.Item(0).Tag, "DWG") <> 0 Then
                    ' LastNode changes only for qualifying nodes. Expanding any other node still
                    ' collapses the previous drawing group but keeps pointing at it, so the next
                    ' expansion collapses it again.
                    LastNode = e.Node
                End If
            End If
        End If
        ' Setting TopNode scrolls the tree so the expanded node sits at the top of the visible
        ' area and its children are in view below it.
        TreeViewProfile.TopNode = e.Node
    End Sub

    ''' <summary>
    ''' Applies the same first-child test as AfterExpand. When the test holds, all children of the
    ''' collapsed node are removed, so the node shows no children until something adds them again.
    ''' This fires for user collapses and for the Collapse call made from AfterExpand.
    ''' </summary>
    Private Sub TreeViewProfile_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewProfile.AfterCollapse
        If e.Node.Nodes.Count > 0 Then
            If InStr(e.Node.Nodes.Item(0).Tag, "|") = 0 Then
                If InStr(e.Node.Nodes.Item(0).Tag, "DWG") <> 0 Then
                    ' After Clear the node has no children. A later collapse or expand of this
                    ' same node therefore fails the Count test, and neither handler treats it as a
                    ' drawing group again.
                    e.Node.Nodes.Clear()
                End If
            End If
        End If
    End Sub

#End Region

End Class
