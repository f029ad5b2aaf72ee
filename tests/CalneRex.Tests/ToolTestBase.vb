Imports ZwcadStandin

''' <summary>
''' Base of the tests of the drawing tools and dialogs: clicks with answers for the prompts
''' (PaletteReach builds a palette as its command does, reaches the plug-in's members and answers the dialogs).
''' </summary>
Public MustInherit Class ToolTestBase

    ''' <summary>Clicks a button or tool strip button with the given answers for its prompts (one per line).</summary>
    Protected Shared Sub Click(item As Object, ParamArray answers As String())
        Host.Input = New StringReader(String.Join(vbLf, answers) & vbLf)
        If TypeOf item Is ToolStripItem Then CType(item, ToolStripItem).PerformClick() Else CType(item, Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The COM view of the active drawing.</summary>
    Protected Shared ReadOnly Property AcDoc As ZWCAD.ZcadDocument
        Get
            Return CType(Host.ActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        End Get
    End Property

    ''' <summary>The model space entities of the active drawing whose COM object name is objectName.</summary>
    Protected Shared Function Entities(objectName As String) As List(Of ZWCAD.ZcadEntity)
        Return AcDoc.ModelSpace.Cast(Of ZWCAD.ZcadEntity)().Where(Function(e) e.ObjectName = objectName).ToList()
    End Function

End Class
