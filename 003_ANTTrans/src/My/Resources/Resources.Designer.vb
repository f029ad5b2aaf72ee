Namespace My.Resources

    ''' <summary>
    ''' Typed access to the toolbar bitmaps of the translation editor (Resources.resx).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(), Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Bitmap(ByVal name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property Save() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("Save")
            End Get
        End Property

        Friend ReadOnly Property OpenFolder() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("OpenFolder")
            End Get
        End Property

        Friend ReadOnly Property BtnPlus14() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("BtnPlus14")
            End Get
        End Property

        Friend ReadOnly Property copy() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("copy")
            End Get
        End Property

        Friend ReadOnly Property btndelete2() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("btndelete2")
            End Get
        End Property

        Friend ReadOnly Property ImportXML() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("ImportXML")
            End Get
        End Property

        Friend ReadOnly Property Search() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("Search")
            End Get
        End Property

        Friend ReadOnly Property Restart() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("Restart")
            End Get
        End Property

        Friend ReadOnly Property export_save() As Global.System.Drawing.Bitmap
            Get
                Return Bitmap("export_save")
            End Get
        End Property

    End Module

End Namespace
