' Attaches to a running ZWCAD instance, lets the user pick objects into a temporary selection set,
' walks the picked entities without acting on them, and then removes the set.
Imports ZWCAD

Public Class clsHideObjects
    Dim Acad As ZwCad.ZcadApplication
    Dim MyDoc As ZwCad.ZcadDocument

    Private Sub clsHideObjects_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub HideObjects()
        Dim MySSet As ZWCAD.ZcadSelectionSet


        Acad = GetObject(, "ZWCAD+.Application")
        MyDoc = Acad.ActiveDocument

        ' MySSet-Variable mit leerer Selektionsmenge füllen
        MySSet = MyDoc.SelectionSets.Add(Now.ToString)
        Try
            MySSet.SelectOnScreen()

            For Each eMe As ZWCAD.ZcadEntity In MySSet

            Next
        Finally
            ' This runs in Finally, so the set is deleted even when the on-screen pick throws.
            MySSet.Delete()
        End Try
    End Sub



End Class
