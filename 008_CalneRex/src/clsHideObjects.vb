Public Class clsHideObjects
    Dim Acad As GcadVbaLib.GcadApplication
    Dim MyDoc As GcadVbaLib.GcadDocument

    Private Sub clsHideObjects_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub HideObjects()
        Acad = GetObject(, "GCAD.Application")
        'Aktives Dokument
        MyDoc = Acad.ActiveDocument

        Dim MySelectionSet As GcadVbaLib.GcadSelectionSet
        Dim ObjSntity As GcadVbaLib.GcadEntity

        ' Add fails on an existing name, and the timestamp changes once per second, so two calls
        ' within a second collide.
        MySelectionSet = MyDoc.SelectionSets.Add(Now.ToString())

        MySelectionSet.SelectOnScreen()

        For Each ObjSntity In MySelectionSet
        Next ObjSntity

    End Sub
End Class
