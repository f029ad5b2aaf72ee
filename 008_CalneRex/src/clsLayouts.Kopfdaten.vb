' Reads and writes a layout's header fields (project name, job number, date, user, and the names
' from the address allocations with AllocId 1 and 3) from and to the folder tables held by
' clsDbTools, and finds an open drawing document by name. GetKopfdaten fills the shared fields
' from the first folder row whose Location matches the drawing and from the matching allocation
' rows. SetKopfdaten writes the same fields back, adds any missing allocation rows, then commits
' through UpdateDbChanges. Both reload the allocation dataset for the folder before selecting from
' it.
Imports System.Data.OleDb
Imports GrxCAD.EditorInput
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Runtime
Imports GrxCAD.Colors
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Windows
Imports GrxCAD.PlottingServices
Imports GrxCAD.Interop
Imports GrxCAD.Interop.Common
Imports AcadLib
Imports gcad = GrxCAD.ApplicationServices.Application
Imports gc = GrxCAD.DatabaseServices
Imports gcg = GrxCAD.Geometry

Partial Public Class clsLayouts
    Inherits UserControl


    ''' <summary>
    ''' Lesen des Inhalt des Kopfbereichs
    ''' </summary>
    Sub GetKopfdaten(ZeichnungsPfad As String)
        Dim FolderIDF As Integer
        Dim Drawing As String

        Try
            ' All six fields are cleared first, so an empty path, a missing clsDbTools or no
            ' matching row leaves blanks rather than values from an earlier drawing.
            ProjectName = ""
            KommNo = ""
            Datum = ""
            Visum = ""
            Arch = ""
            Bauh = ""

            If ZeichnungsPfad = "" Then Exit Sub

            If Not clsDbTools Is Nothing Then
                ' The folder number comes from the passed path, while the drawing used for the
                ' Location match comes from MyDwg.
                FolderIDF = clsDbTools.SearchParentNo(ZeichnungsPfad)
                clsDbTools.GetDataset("tbFoldersAddrAllocation", clsDbTools.dsFoldersAddrAllocation, "FolderIDF=" & CStr(FolderIDF))

                Drawing = clsDbTools.Searchparent(MyDwg)

                ' Single quotes are doubled so a path such as Plan's.dwg becomes Plan''s.dwg and
                ' stays a valid filter string; only the first matching row is used.
                Dim fDR() As DataRow = clsDbTools.dsFolders.Tables(0).Select("Location like '" & Replace(Drawing, "'", "''") & "'")
                If fDR.Count > 0 Then
                    If Not IsDBNull(fDR(0).Item("Item")) Then ProjectName = CStr(fDR(0).Item("Item"))
                    If Not IsDBNull(fDR(0).Item("Num")) Then KommNo = CStr(fDR(0).Item("Num"))
                    ' CreateDate is formatted day first with dots, as a two-digit day and month
                    ' and a four-digit year.
                    If Not IsDBNull(fDR(0).Item("CreateDate")) Then Datum = Format(fDR(0).Item("CreateDate"), "dd.MM.yyyy")
                    If Not IsDBNull(fDR(0).Item("Usr")) Then Visum = CStr(fDR(0).Item("Usr"))

                    ' AllocId 1 supplies Arch and AllocId 3 supplies Bauh; each field stays empty
                    ' when its row is missing or its VisibleName is null.
                    Dim fDAR() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select("FolderIDF=" & CStr(FolderIDF) & " and AllocId=1")
                    If fDAR.Count > 0 Then
                        If Not IsDBNull(fDAR(0).Item("VisibleName")) Then Arch = CStr(fDAR(0).Item("VisibleName"))

                    End If

                    Dim fDAR3() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select("FolderIDF=" & CStr(FolderIDF) & " and AllocId=3")
                    If fDAR3.Count > 0 Then
                        If Not IsDBNull(fDAR3(0).Item("VisibleName")) Then Bauh = CStr(fDAR3(0).Item("VisibleName"))

                    End If

                End If

            End If

        Catch ex As GrxCAD.Runtime.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Eintrag des Inhalts des Kopfbereiches
    ''' </summary>
    Private Sub SetKopfdaten()
        Dim FolderIDF As Integer
        Dim Drawing As String

        Try

            If Not clsDbTools Is Nothing Then
                Drawing = clsDbTools.Searchparent(MyDwg)
                ' Here the folder number is derived from the resolved drawing rather than from a
                ' path argument.
                FolderIDF = clsDbTools.SearchParentNo(Drawing)
                clsDbTools.GetDataset("tbFoldersAddrAllocation", clsDbTools.dsFoldersAddrAllocation, "FolderIDF=" & CStr(FolderIDF))

                Dim fDR() As DataRow = clsDbTools.dsFolders.Tables(0).Select("Location like '" & Replace(Drawing, "'", "''") & "'")
                If fDR.Count > 0 Then
                    ' Only Item and Num are written back; Datum and Visum are only read in this
                    ' class.
                    fDR(0).Item("Item") = ProjectName
                    fDR(0).Item("Num") = KommNo

                    Dim fDAR() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select("FolderIDF=" & CStr(FolderIDF) & " and AllocId=1")
                    ' An existing AllocId 1 row is updated and stamped with the current time;
                    ' otherwise a new row is added for this folder, so a later GetKopfdaten finds
                    ' it.
                    If fDAR.Count > 0 Then
                        fDAR(0).Item("VisibleName") = Arch
                        fDAR(0).Item("SaveDate") = Now
                    Else
                        Dim r As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).NewRow
                        r.Item("FolderIDF") = FolderIDF
                        r.Item("VisibleName") = Arch
                        r.Item("AllocId") = 1
                        r.Item("SaveDate") = Now
                        clsDbTools.dsFoldersAddrAllocation.Tables(0).Rows.Add(r)

                    End If

                    Dim fDAR3() As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).Select("FolderIDF=" & CStr(FolderIDF) & " and AllocId=3")
                    ' Same update-or-insert as for AllocId 1, here for the Bauh name under AllocId
                    ' 3.
                    If fDAR3.Count > 0 Then
                        fDAR3(0).Item("VisibleName") = Bauh
                    Else
                        Dim r As DataRow = clsDbTools.dsFoldersAddrAllocation.Tables(0).NewRow
                        r.Item("FolderIDF") = FolderIDF
                        r.Item("VisibleName") = Bauh
                        r.Item("AllocId") = 3
                        r.Item("SaveDate") = Now
                        clsDbTools.dsFoldersAddrAllocation.Tables(0).Rows.Add(r)

                    End If

                End If

                ' Commits the pending dataset changes; this also runs when no folder row matched.
                clsDbTools.UpdateDbChanges()
            End If

        Catch ex As GrxCAD.Runtime.Exception
        End Try


    End Sub
    ''' <summary>
    ''' Sucht das Acad-Dokument aufgrund des vollen Pfads oder des Namens und gibt es zurück
    ''' </summary>
    Private Function CheckGcadDocument(Drawing As String) As GcadVbaLib.GcadDocument

        ' Each open document is compared case-insensitively, first by full path and then by file
        ' name, so either form of Drawing matches; the first match is returned, and Nothing is
        ' returned when none matches.
        For i = 0 To Acad.Documents.Count - 1
            ' AcDoc is a shared field, so after the loop it holds the last document inspected;
            ' ElementAtOrDefault enumerates up to index i on each pass.
            AcDoc = Acad.Documents.Cast(Of Object).ElementAtOrDefault(i)
            If AcDoc.FullName.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If

            If AcDoc.Name.ToLower = Drawing.ToLower Then
                Return AcDoc
            End If

        Next i

        Return Nothing


    End Function
End Class
