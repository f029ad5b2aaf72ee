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

        ' Add fails on an existing name; the timestamp changes once per second, so the set is
        ' deleted after use to free the name for the next call.
        MySelectionSet = MyDoc.SelectionSets.Add(Now.ToString())

        Try
            MySelectionSet.SelectOnScreen()

            For Each ObjSntity In MySelectionSet
            Next ObjSntity
        Finally
            MySelectionSet.Delete()
        End Try

    End Sub
End Class
