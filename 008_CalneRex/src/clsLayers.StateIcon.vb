' Marshals list-view state-icon access for a layer user control onto the UI thread. GetActiveLvi
' fetches an item by index only if it has a state image. ChangeStateIconLvi sets that image index.
' When called from another thread, each one re-invokes itself through its matching delegate.
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl


#Region "Layerfarben am State-Icon anzeigen"
    Private Delegate Function DelgGetActiveLvi(Item As Integer) As ListViewItem
    Private Delegate Sub DelgChangeStateIcon(Lvi As ListViewItem, Imgi As Integer)
    Private Function GetActiveLvi(Item As Integer) As ListViewItem
        'abrufen ob ListViewLayers immer
        If Not ListViewLayers Is Nothing Then
            ' Off the UI thread, this same function runs again through Invoke, and its result is
            ' cast back to ListViewItem.
            If ListViewLayers.InvokeRequired Then
                Dim d As New DelgGetActiveLvi(AddressOf GetActiveLvi)
                Return CType(ListViewLayers.Invoke(d, New Object() {Item}), ListViewItem)
            Else
                Try
                    Dim Lvi As ListViewItem = ListViewLayers.Items.Item(Item)
                    ' Items with no state image (index -1) count as inactive and yield Nothing.
                    If Lvi.StateImageIndex > -1 Then
                        Return Lvi
                    Else
                        Return Nothing
                    End If
                Catch ex As System.ArgumentOutOfRangeException
                    ' An index outside the item range yields Nothing instead of an exception.
                    Return Nothing
                Catch ex As GrxCAD.Runtime.Exception
                    Return Nothing
                End Try
            End If
        Else
            Return Nothing
        End If
    End Function
    Private Sub ChangeStateIconLvi(Lvi As ListViewItem, Imgi As Integer)
        If Not ListViewLayers Is Nothing Then
            If ListViewLayers.InvokeRequired Then
                Dim d As New DelgChangeStateIcon(AddressOf ChangeStateIconLvi)
                ListViewLayers.Invoke(d, New Object() {Lvi, Imgi})
            Else
                ' Reached only on the list's own thread, directly or after the Invoke hop above.
                Lvi.StateImageIndex = Imgi
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Further delegate signatures for the same Invoke-based cross-thread calling pattern.
    ''' </summary>
    Private Delegate Function DelgCheckActiveTabcontrol() As Object
    Private Delegate Sub DelgCurrentLayerListview()
    Private Delegate Sub DelgCurrentLayerTreeview()
    Private Delegate Function DelgGetLayersTag(I As Integer) As Object
    Private Delegate Sub DelgHighlightObjectlayersTable()
    Private Delegate Sub DelgLoading()
    Private Delegate Sub DelgMakeSureVisible(I As Integer)
    Private Delegate Sub DelgSetItemBackColor(I As Integer, C As System.Drawing.Color)
    Private Delegate Sub DelgShowCLayer()


End Class
