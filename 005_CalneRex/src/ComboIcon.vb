''' <summary>
''' Owner-drawn ComboBox that shows an image from its ImageList in front of each item's text.
''' Used by clsLayers (Events, Loading, LayerOnOff): New, ImageList, Items.Add(ComboBoxIconItem),
''' SelectedIndex/SelectedItem, DropDownWidth, DropDownStyle, Dock and the ComboBox events.
''' </summary>
Public Class ComboIcon
    Inherits ComboBox

    Private m_ImageList As ImageList

    Public Sub New()
        MyBase.New()
        ' Every item is drawn by OnDrawItem, with room for a 16 px image.
        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.ItemHeight = 18
    End Sub

    ''' <summary>
    ''' The images the items point at with ComboBoxIconItem.ImageIndex.
    ''' </summary>
    Public Property ImageList() As ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal value As ImageList)
            m_ImageList = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index < 0 OrElse e.Index >= Me.Items.Count Then
            MyBase.OnDrawItem(e)
            Exit Sub
        End If

        Dim itm As Object = Me.Items(e.Index)
        Dim txt As String = Me.GetItemText(itm)
        Dim imgIdx As Integer = -1
        If TypeOf itm Is ComboBoxIconItem Then imgIdx = CType(itm, ComboBoxIconItem).ImageIndex

        Dim x As Integer = e.Bounds.Left + 1
        ' An index outside the list draws the text alone, at the same indent.
        If Not m_ImageList Is Nothing Then
            If imgIdx >= 0 And imgIdx < m_ImageList.Images.Count Then
                Dim img As Image = m_ImageList.Images(imgIdx)
                Dim y As Integer = e.Bounds.Top + (e.Bounds.Height - m_ImageList.ImageSize.Height) \ 2
                e.Graphics.DrawImage(img, x, y, m_ImageList.ImageSize.Width, m_ImageList.ImageSize.Height)
            End If
            x += m_ImageList.ImageSize.Width + 3
        End If

        Dim textRect As New Rectangle(x, e.Bounds.Top, Math.Max(0, e.Bounds.Right - x), e.Bounds.Height)
        TextRenderer.DrawText(e.Graphics, txt, e.Font, textRect, e.ForeColor, _
                              TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        MyBase.OnDrawItem(e)
    End Sub

End Class

''' <summary>
''' One entry of a ComboIcon: the shown text, a Tag (clsLayers keeps its layer filter there, e.g.
''' "ST_" or "/0") and the index of its image in the combo's ImageList.
''' </summary>
Public Class ComboBoxIconItem

    Public Text As String
    Public Tag As Object
    Public ImageIndex As Integer

    Public Sub New(ByVal Text As String, ByVal Tag As Object, ByVal ImageIndex As Integer)
        Me.Text = Text
        Me.Tag = Tag
        Me.ImageIndex = ImageIndex
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

End Class
