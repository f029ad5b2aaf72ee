' Loads and saves the header values of the current drawing's project folder, and finds an open
' ZWCAD document by path or name. GetKopfdaten fills the shared fields ProjectName, KommNo, Datum,
' Visum, Arch and Bauh from the folder row in dsFolders and from the address allocations in
' dsFoldersAddrAllocation. SetKopfdaten writes these values back, adds missing allocation rows,
' and then commits through clsDbTools.UpdateDbChanges. Both reload the allocation rows filtered to
' the parent folder number before selecting from them. Only ZWCAD runtime exceptions are caught
' and ignored; any other exception reaches the caller.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZWCAD

Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Imports System.Math

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl


    Public Sub GetKopfdaten(ByVal ZeichnungsPfad As String)
        Try
            ' The fields are cleared first. An empty path, a missing clsDbTools or an unmatched
            ' folder then leaves blank values instead of those from a previously read drawing.
            ProjectName = ""
            KommNo = ""
            Datum = ""
            Visum = ""
            Arch = ""
            Bauh = ""

            If ZeichnungsPfad = "" Then Exit Sub

            If Not clsDbTools Is Nothing Then
                ' The parent number comes from the path passed in. The folder row below is found
                ' from MyDwg instead.
                Dim parentNo As Integer = clsDbTools.SearchParentNo(ZeichnungsPfad)
                clsDbTools.GetDataset("tbFoldersAddrAllocation", clsDbTools.dsFoldersAddrAllocation, "FolderIDF=" & parentNo)

                Dim dwg As String = clsDbTools.Searchparent(MyDwg)
                ' Single quotes are doubled so the path stays a valid literal in the
                ' DataTable.Select filter. For example, a path containing x'y becomes 'x''y'.
                Dim strFiltFolder As String = "Location = '" & Replace(dwg, "'", "''") & "'"
                Dim rowsFolder() As DataRow = clsDbTools.dsFolders.Tables(0).Select(strFiltFolder)
                ' Only the first matching folder row is read. A DBNull column leaves its field
                ' empty.
                If rowsFolder.Count > 0 Then
                    'Props in dwg Übernehmen
                    If Not IsDBNull(rowsFolder(0).Item("Item")) Then ProjectName = rowsFolder(0).Item("Item")
                    If Not IsDBNull(rowsFolder(0).Item("Num")) Then KommNo = rowsFolder(0).Item("Num")

                    ' The day and month are two digits each, separated by dots, followed by the
                    ' four-digit year.
                    If Not IsDBNull(rowsFolder(0).Item("CreateDate")) Then Datum = Format(rowsFolder(0).Item("CreateDate"), "dd.MM.yyyy")
                    If Not IsDBNull(rowsFolder(0).Item("Usr")) Then Visum = rowsFolder(0).Item("Usr")

                    ' The allocation with AllocId 1 supplies Arch and the one with AllocId 3
                    ' supplies Bauh. SetKopfdaten writes back using the same pairing.
                    Dim strFiltAllocationPrim As String = "FolderIDF=" & parentNo & " and AllocId=1"
                    Dim rowsAllocationPrim() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select(strFiltAllocationPrim)
                    If rowsAllocationPrim.Count > 0 Then
                        If Not IsDBNull(rowsAllocationPrim(0).Item("VisibleName")) Then Arch = rowsAllocationPrim(0).Item("VisibleName")
                    End If

                    Dim strFiltAllocationSec As String = "FolderIDF=" & parentNo & " and AllocId=3"
                    Dim rowsAllocationSec() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select(strFiltAllocationSec)
                    If rowsAllocationSec.Count > 0 Then
                        If Not IsDBNull(rowsAllocationSec(0).Item("VisibleName")) Then Bauh = rowsAllocationSec(0).Item("VisibleName")
                    End If

                End If

            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only ProjectName, KommNo, Arch and Bauh are written. Datum and Visum are read-only here.
    ''' </summary>
    Private Sub SetKopfdaten()
        Try
            If Not clsDbTools Is Nothing Then
                Dim dwg As String
                dwg = clsDbTools.Searchparent(MyDwg)

                ' Here the parent number and the folder lookup both come from the same
                ' Searchparent result.
                Dim parentNo As Integer = clsDbTools.SearchParentNo(dwg)
                clsDbTools.GetDataset("tbFoldersAddrAllocation", clsDbTools.dsFoldersAddrAllocation, "FolderIDF=" & parentNo)

                Dim strFiltFolder As String = "Location = '" & Replace(dwg, "'", "''") & "'"
                Dim rowsFolder() As DataRow = clsDbTools.dsFolders.Tables(0).Select(strFiltFolder)
                If rowsFolder.Count > 0 Then
                    rowsFolder(0).Item("Item") = ProjectName
                    rowsFolder(0).Item("Num") = KommNo

                    Dim strFiltAllocationPrim As String = "FolderIDF=" & parentNo & " and AllocId=1"
                    Dim rowsAllocationPrim() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select(strFiltAllocationPrim)
                    If rowsAllocationPrim.Count > 0 Then
                        rowsAllocationPrim(0).Item("VisibleName") = Arch
                        rowsAllocationPrim(0).Item("SaveDate") = Now
                    Else
                        ' A missing primary allocation is created with the folder number and
                        ' AllocId 1, so a later GetKopfdaten finds it with its filter.
                        Dim newRowAddr As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).NewRow
                        newRowAddr.Item("FolderIDF") = parentNo
                        newRowAddr.Item("VisibleName") = Arch
                        newRowAddr.Item("AllocId") = 1                             'Primär
                        newRowAddr.Item("SaveDate") = Now
                        clsDbTools.dsFoldersAddrAllocation.Tables(0).Rows.Add(newRowAddr)
                    End If

                    Dim strFiltAllocationSec As String = "FolderIDF=" & parentNo & " and AllocId=3"
                    Dim rowsAllocationSec() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select(strFiltAllocationSec)
                    If rowsAllocationSec.Count > 0 Then
                        rowsAllocationSec(0).Item("VisibleName") = Bauh
                    Else
                        ' The secondary row mirrors the primary one with AllocId 3, which holds
                        ' Bauh.
                        Dim newRowAddr As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).NewRow
                        newRowAddr.Item("FolderIDF") = parentNo
                        newRowAddr.Item("VisibleName") = Bauh
                        newRowAddr.Item("AllocId") = 3                             'Sekundär
                        newRowAddr.Item("SaveDate") = Now
                        clsDbTools.dsFoldersAddrAllocation.Tables(0).Rows.Add(newRowAddr)
                    End If

                End If

                ' The commit runs even when no folder row matched. In that case no row was changed
                ' here.
                clsDbTools.UpdateDbChanges()

            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Compares each open document first by full path and then by short name, ignoring case.
    ''' Returns the first match, or Nothing when no document matches or none are open.
    ''' </summary>
    Private Function CheckZcadDocument(ByVal Drawing As String) As ZWCAD.ZcadDocument
        For DocCount = 0 To Acad.Documents.Count - 1
            ' AcDoc is a class-level field. After a search without a match, it still holds the
            ' last document inspected.
            AcDoc = Acad.Documents(DocCount)
            If AcDoc.FullName.ToString.ToLower = Drawing.ToLower Then
                Return AcDoc
            ElseIf AcDoc.Name.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If
        Next
        Return Nothing
    End Function

End Class
