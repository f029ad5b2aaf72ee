''' <summary>
''' GetObject(, "ZWCAD+.Application") finds the running CAD through COM's running-object table, which
''' Mono lacks. The running CAD is the host that loaded this plug-in, so its application object is
''' returned; every other call goes on to Interaction.GetObject.
''' </summary>
Module basGetObject

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If String.IsNullOrEmpty(PathName) AndAlso String.Equals([Class], "ZWCAD+.Application", StringComparison.OrdinalIgnoreCase) Then
            Return ZwSoft.ZwCAD.ApplicationServices.Application.ZcadApplication
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function

End Module
