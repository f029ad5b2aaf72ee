' Stand-in for the Windows Script Host object model (COM, IWshRuntimeLibrary): compile-only.
' Its one caller, MibeBex2.createShortCut, is never called; there is no COM on this machine, so
' saving a shortcut says so.
Namespace IWshRuntimeLibrary

    Public Interface WshShell
        Function CreateShortcut(ByVal PathLink As String) As WshShortcut
    End Interface

    Public Interface WshShortcut
        Property TargetPath As String
        Property Description As String
        Property WorkingDirectory As String
        Property Arguments As String
        Sub Save()
    End Interface

    Public Class WshShellClass
        Implements WshShell

        Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut Implements WshShell.CreateShortcut
            Throw New PlatformNotSupportedException("Windows Script Host shortcuts need COM")
        End Function
    End Class

End Namespace
