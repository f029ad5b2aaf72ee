' Reads and sets state images on layer list view items, marshalling each call onto the control's
' UI thread so other threads can use them.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each private delegate matches a method's signature so that method can pass itself to Invoke
    ''' when called off the UI thread.
    ''' </summary>
    Private Delegate Sub DelgChangeStateIcon(ByVal Lvi As ListViewItem, ByVal Imgi As Integer)
    Private Delegate Sub DelgCurrentLayerTreeview()
    Private Delegate Sub DelgCurrentLayerListview()
    Private Delegate Sub DelgLoading()
    Private Delegate Function DelgCheckActiveTabcontrol() As Object
    Private Delegate Sub DelgShowCLayer()
    Private Delegate Function DelgGetActiveLvi(ByVal Item As Integer) As ListViewItem
    Public Delegate Sub DwgChangedEventHandler()
    Public Delegate Sub SetLayernameEventHandler(ByVal Layername As String)

    ''' <summary>
    ''' Returns the item at the index only if it has a state image; no list view or an out-of-range
    ''' index gives Nothing.
    ''' </summary>
    Private Function GetActiveLvi(ByVal Item As Integer) As ListViewItem
        If Not ListViewLayers Is Nothing Then
            If ListViewLayers.InvokeRequired Then
                Dim dgGLvi As New DelgGetActiveLvi(AddressOf GetActiveLvi)
                ' Invoke blocks until the UI thread reruns this method, then returns its result.
                Return ListViewLayers.Invoke(dgGLvi, New Object() {Item})
            Else
                Try
                    Dim Lvi As ListViewItem = ListViewLayers.Items.Item(Item)
                    ' A StateImageIndex of -1 means the item has no state image.
                    If Lvi.StateImageIndex > -1 Then
                        Return Lvi
                    Else
                        Return Nothing
                    End If
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    Return Nothing
                Catch ex As System.ArgumentOutOfRangeException
                    Return Nothing
                End Try
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Sets the item's state image on the UI thread and does nothing if the list view is Nothing.
    ''' </summary>
    Private Sub ChangeStateIconLvi(ByVal Lvi As ListViewItem, ByVal Imgi As Integer)
        If Not ListViewLayers Is Nothing Then
            If ListViewLayers.InvokeRequired Then
                Dim dgcsi As New DelgChangeStateIcon(AddressOf ChangeStateIconLvi)
                ListViewLayers.Invoke(dgcsi, New Object() {Lvi, Imgi})
            Else
                Lvi.StateImageIndex = Imgi
            End If
        End If
    End Sub

End Class
