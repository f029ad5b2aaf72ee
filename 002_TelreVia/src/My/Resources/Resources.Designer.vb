Namespace My.Resources

    ''' <summary>
    ''' Typed access to the bitmaps of the registration form (Resources.resx: blank placeholders).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(), Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("TelreVia.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property keys() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("keys"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eventlogFailureAudit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("eventlogFailureAudit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
