''' <summary>
''' Connects to the running Bricscad application over COM and lets the user pick objects on screen
''' into a selection set named after the current time. It then walks the picked entities and deletes
''' the set.
''' </summary>
Public Class clsHideObjects

  Dim Acad As BricscadApp.AcadApplication
  Dim MyDoc As BricscadApp.AcadDocument

  Private Sub clsHideObjects_Load(sender As Object, e As EventArgs) Handles Me.Load

  End Sub

  Private Sub HideObjects()

    Acad = GetObject(, "BricscadApp.AcadApplication")
    MyDoc = Acad.ActiveDocument

    Dim objObjects As BricscadApp.AcadSelectionSet
    objObjects = MyDoc.SelectionSets.Add(Now.ToString)

    Dim anyEntity As BricscadDb.AcadEntity

    objObjects.SelectOnScreen()

    For Each anyEntity In objObjects
    Next

    objObjects.Delete()

  End Sub

End Class
