Partial Class clsFrame
    Inherits System.Windows.Forms.UserControl

End Class
