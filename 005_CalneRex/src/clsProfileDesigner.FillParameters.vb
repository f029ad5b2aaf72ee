' Turns the raw parameter cells of one drawing-list row into display values, and controls how the
' profile tree view expands and collapses. fill_parameters reads columns Param1 to Param22 of the
' DrawingList row at the given index. For each column n it searches the first table of
' m_dts_ParamStringTable for a row with ParamNr = n and the same ParamValue, and stores that row's
' SubValue, or else the raw cell text, in m_str_Parameters(index, n). The two tree handlers share
' LastNode. Expanding a node collapses the last remembered node, which fires AfterCollapse, and
' that handler drops the children of any node whose first child is tagged as a DWG level. The
' BricsCAD compile constant chooses between the ZwCAD and BricsCAD runtime namespaces.
#If BricsCAD = 0 Then
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Interop.Common
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Interop
#Else
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Bricscad.Windows
#End If
Imports System.Math
Imports System

Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl


#Region "Parameter_Variable"

#End Region

#Region "fill_Parameters"
    ''' <summary>
    ''' Fills slots 1 to 22 of row a_int_Index in m_str_Parameters and leaves slot 0 untouched. The
    ''' index must be a valid row of the DrawingList table and a valid first index of the array,
    ''' whose second dimension must reach at least 22. Otherwise an exception is thrown part way
    ''' through, and the slots already written stay filled. Each of the 22 blocks below has the same
    ''' shape and differs only in its number, so a change to one rule has to be repeated in all of
    ''' them.
    ''' </summary>
    Private Sub fill_parameters(ByVal a_int_Index As Integer)


        ' Frame Suchen 
        '*************

        Dim row_Param1() As DataRow = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=1 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        ' The filter is built by doubling every single quote, which keeps a quote inside the cell
        ' from ending the string literal of the DataTable expression. For example, if Param1 holds
        ' A'B, the filter reads ParamNr=1 AND ParamValue='A''B'. Appending "" turns a DBNull cell
        ' into an empty string, so an empty cell is looked up as ParamValue=''.
        If row_Param1.Length > 0 Then
            ' When several lookup rows match, only the first one returned by Select is used.
            ' Appending "" keeps a DBNull SubValue from raising an error and stores an empty
            ' string instead.
            m_str_Parameters(a_int_Index, 1) = row_Param1(0).Item("SubValue") & ""
        Else
            ' If no lookup row matches, the raw cell text is kept unchanged, so a value with no
            ' mapping is still shown. For example, if Param1 holds A'B and there is no match, the
            ' slot gets A'B with the quote single, not doubled.
            m_str_Parameters(a_int_Index, 1) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param1") & ""
        End If

        ' Generischer S³ulentyp filtern
        '******************************
        row_Param1 = Nothing
        ' Same lookup for column Param2 with ParamNr=2. Setting row_Param1 to Nothing first does
        ' not change the result, because Select always returns a new array, empty when nothing
        ' matches.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=2 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        ' Length is 0 when nothing matches, because Select returns an empty array rather than
        ' Nothing. That is why no null check is needed here.
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 2) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 2) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param2") & ""
        End If

        ' Verbindungstyp filtern
        '******************************
        row_Param1 = Nothing
        ' Lookup for Param3 with ParamNr=3. The column name, the ParamNr in the filter and the
        ' array slot all carry the same number and must stay in step.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=3 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 3) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 3) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param3") & ""
        End If


        row_Param1 = Nothing
        ' Lookup for Param4. If a slot number differs from its ParamNr, the mapping of one
        ' parameter is written into the slot of another without any error.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=4 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 4) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 4) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param4") & ""
        End If


        row_Param1 = Nothing
        ' Lookup for Param5 with ParamNr=5, following the same first-match-or-raw rule.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=5 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 5) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 5) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param5") & ""
        End If


        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=6 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 6) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 6) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param6") & ""
        End If

        row_Param1 = Nothing
        ' Lookup for Param7. Every block sends a separate Select over the whole lookup table, so
        ' one call runs 22 filtered scans.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=7 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 7) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 7) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param7") & ""
        End If


        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=8 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 8) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 8) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param8") & ""
        End If

        row_Param1 = Nothing
        ' Lookup for Param9 with ParamNr=9.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=9 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 9) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 9) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param9") & ""
        End If


        row_Param1 = Nothing
        ' Lookup for Param10. From here on the numbers have two digits, and the filter ParamNr=10
        ' compares numbers, so it does not also match 1.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=10 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 10) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 10) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param10") & ""
        End If

        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=11 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 11) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 11) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param11") & ""
        End If

        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=12 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 12) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 12) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param12") & ""
        End If


        row_Param1 = Nothing
        ' Lookup for Param13 with ParamNr=13.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=13 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 13) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 13) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param13") & ""
        End If

        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=14 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 14) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 14) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param14") & ""
        End If


        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=15 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 15) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 15) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param15") & ""
        End If

        row_Param1 = Nothing
        ' Lookup for Param16 with ParamNr=16.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=16 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 16) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 16) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param16") & ""
        End If


        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=17 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 17) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 17) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param17") & ""
        End If

        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=18 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 18) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 18) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param18") & ""
        End If

        row_Param1 = Nothing
        ' Lookup for Param19 with ParamNr=19.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=19 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 19) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 19) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param19") & ""
        End If

        row_Param1 = Nothing
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=20 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 20) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 20) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param20") & ""
        End If


        row_Param1 = Nothing
        ' Lookup for Param21 with ParamNr=21.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=21 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 21) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 21) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param21") & ""
        End If

        row_Param1 = Nothing
        ' Lookup for Param22, the last column read. DrawingList must contain a column with this
        ' name, or the Item call throws an exception.
        row_Param1 = Me.m_dts_ParamStringTable.Tables(0).Select("ParamNr=22 AND ParamValue='" & Replace(Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & "", "'", "''") & "'")   ' Load Values of corresponding ParamNr value
        If row_Param1.Length > 0 Then
            m_str_Parameters(a_int_Index, 22) = row_Param1(0).Item("SubValue") & ""
        Else
            m_str_Parameters(a_int_Index, 22) = Me.m_dts_DrawingListDWGBMP.Tables("DrawingList").Rows(a_int_Index).Item("Param22") & ""
        End If
        ' Releases the last result array. The method returns nothing, and all of its output is in
        ' m_str_Parameters.
        row_Param1 = Nothing

    End Sub
#End Region

#Region "Treeview_Events"


    ''' <summary>
    ''' Keeps at most one DWG-level node open. Before anything else, the previously remembered node
    ''' is collapsed, unless it is the node being expanded now.
    ''' </summary>
    Private Sub TreeViewProfile_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewProfile.AfterExpand


        ' Aktualisieren der Treeview
        '****************************
        If Not LastNode Is Nothing AndAlso Not LastNode Is e.Node Then LastNode.Collapse()

        ' A node is remembered only if it has children and its first child's Tag contains "DWG"
        ' but no "|". If the Tag is Nothing, InStr returns 0 and the node is not remembered. If
        ' the expanded node does not qualify, LastNode keeps its old value, so the next expand
        ' collapses that older node again.
        If e.Node.Nodes.Count > 0 Then
            If InStr(e.Node.Nodes(0).Tag, "|") = 0 Then
                If InStr(e.Node.Nodes(0).Tag, "DWG") Then
                    LastNode = e.Node

                End If
            End If
        End If
        ' Scrolls the tree so that the expanded node becomes the first visible node and its
        ' children appear below it.
        Me.TreeViewProfile.TopNode = e.Node

    End Sub
    ''' <summary>
    ''' Uses the same first-child test as the expand handler. When LastNode.Collapse() in the expand
    ''' handler fires this event for the remembered node, its children are removed. It then stays
    ''' empty until nodes are added to it again.
    ''' </summary>
    Private Sub TreeViewProfile_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewProfile.AfterCollapse

        ' A node without children is left as it is, which also keeps Nodes(0) from being read on
        ' an empty collection.
        If e.Node.Nodes.Count > 0 Then
            If InStr(e.Node.Nodes(0).Tag, "|") = 0 Then
                If InStr(e.Node.Nodes(0).Tag, "DWG") Then
                    ' Only the children are cleared and the node itself stays in the tree. Nodes
                    ' whose first child Tag contains "|" keep their children when collapsed.
                    e.Node.Nodes.Clear()
                End If
            End If
        End If

    End Sub
#End Region
End Class
