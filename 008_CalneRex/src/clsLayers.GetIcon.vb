' Supplies the layer panel control with the icon bitmap file name for each layer name, and moves
' the entities the user has already selected in the active drawing onto a chosen layer. GetIcon is
' a plain lookup from a layer name to a file name. ChangeObjectLayers locks the active document,
' opens one transaction, reads the implied selection and rewrites each entity's Layer inside it,
' then commits or aborts the whole change. The reload button handler calls Loading again.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Runtime

Imports TELVOVAN_Lib
Imports Ot = TELVOVAN_Lib.Ot

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Matching is exact and case-sensitive on the whole name, so "al_cent" or "AL_CENT " falls
    ''' through to Case Else. The result is only a file name; loading the bitmap is left to the
    ''' caller.
    ''' </summary>
    Private Function GetIcon(ByVal LayerName As String) As String
        'not nice returns but nice speed
        Select Case LayerName

            ' Each two-letter group below maps its six suffixes onto one icon family, with HATCH
            ' always going to the -schraf file; for example "GL_HATCH" gives
            ' "ico_LayGlass-schraf16.bmp".
            Case "AL_CENT" : Return "ico_LayAlu-Cent16.bmp"
            Case "AL_CONT" : Return "ico_LayAlu-Cont16.bmp"
            Case "AL_EDGE" : Return "ico_LayAlu-Edge16.bmp"
            Case "AL_HIDD" : Return "ico_LayAlu-Hidd16.bmp"
            Case "AL_HATCH" : Return "ico_LayAlu-schraf16.bmp"
            Case "AL_TEXT" : Return "ico_LayAlu-Text16.bmp"

            Case "CN_CENT" : Return "ico_LayCN-Cent16.bmp"
            Case "CN_CONT" : Return "ico_LayCN-Cont16.bmp"
            Case "CN_EDGE" : Return "ico_LayCN-Edge16.bmp"
            Case "CN_HIDD" : Return "ico_LayCN-Hidd16.bmp"
            Case "CN_HATCH" : Return "ico_LayCN-schraf16.bmp"
            Case "CN_TEXT" : Return "ico_LayCN-Text16.bmp"

            Case "GL_CENT" : Return "ico_LayGlass-Cent16.bmp"
            Case "GL_CONT" : Return "ico_LayGlass-Cont16.bmp"
            Case "GL_EDGE" : Return "ico_LayGlass-Edge16.bmp"
            Case "GL_HIDD" : Return "ico_LayGlass-Hidd16.bmp"
            Case "GL_HATCH" : Return "ico_LayGlass-schraf16.bmp"
            Case "GL_TEXT" : Return "ico_LayGlass-Text16.bmp"

            Case "GM_CENT" : Return "ico_LayGM-Cent16.bmp"
            Case "GM_CONT" : Return "ico_LayGM-Cont16.bmp"
            Case "GM_EDGE" : Return "ico_LayGM-Edge16.bmp"
            Case "GM_HIDD" : Return "ico_LayGM-Hidd16.bmp"
            Case "GM_HATCH" : Return "ico_LayGM-schraf16.bmp"
            Case "GM_TEXT" : Return "ico_LayGM-Text16.bmp"

            Case "PL_CENT" : Return "ico_LayPL-Cent16.bmp"
            Case "PL_CONT" : Return "ico_LayPL-Cont16.bmp"
            Case "PL_EDGE" : Return "ico_LayPL-Edge16.bmp"
            Case "PL_HIDD" : Return "ico_LayPL-Hidd16.bmp"
            Case "PL_HATCH" : Return "ico_LayPL-schraf16.bmp"
            Case "PL_TEXT" : Return "ico_LayPL-Text16.bmp"

            Case "ST_CENT" : Return "ico_LaySteel-Cent16.bmp"
            Case "ST_CONT" : Return "ico_LaySteel-Cont16.bmp"
            Case "ST_EDGE" : Return "ico_LaySteel-Edge16.bmp"
            Case "ST_HIDD" : Return "ico_LaySteel-Hidd16.bmp"
            Case "ST_HATCH" : Return "ico_LaySteel-schraf16.bmp"
            Case "ST_TEXT" : Return "ico_LaySteel-Text16.bmp"

            Case "VI_CENT" : Return "ico_LayVis-Cent16.bmp"
            Case "VI_CONT" : Return "ico_LayVis-Cont16.bmp"
            Case "VI_EDGE" : Return "ico_LayVis-Edge16.bmp"
            Case "VI_HIDD" : Return "ico_LayVis-Hidd16.bmp"
            Case "VI_HATCH" : Return "ico_LayVis-schraf16.bmp"
            Case "VI_TEXT" : Return "ico_LayVis-Text16.bmp"

            Case "WA_CENT" : Return "ico_LayWall-Cent16.bmp"
            Case "WA_CONT" : Return "ico_LayWall-Cont16.bmp"
            Case "WA_EDGE" : Return "ico_LayWall-Edge16.bmp"
            Case "WA_HIDD" : Return "ico_LayWall-Hidd16.bmp"
            Case "WA_HATCH" : Return "ico_LayWall-schraf16.bmp"
            Case "WA_TEXT" : Return "ico_LayWall-Text16.bmp"

            Case "WO_CENT" : Return "ico_LayWood-Cent16.bmp"
            Case "WO_CONT" : Return "ico_LayWood-Cont16.bmp"
            Case "WO_EDGE" : Return "ico_LayWood-Edge16.bmp"
            Case "WO_HIDD" : Return "ico_LayWood-Hidd16.bmp"
            Case "WO_HATCH" : Return "ico_LayWood-schraf16.bmp"
            Case "WO_TEXT" : Return "ico_LayWood-Text16.bmp"


            ' The numbered groups reuse other families and have no EDGE entry, so "050_EDGE" takes
            ' the Case Else default. Their CONT layers, and 018_POINT, get a LayOn icon instead of
            ' the family's Cont icon.
            Case "018_CENT" : Return "ico_LayCN-Cent16.bmp"
            Case "018_CONT" : Return "ico_LayOn-Lrot16.bmp"
            Case "018_POINT" : Return "ico_LayOn-Lrot16.bmp"
            Case "018_HIDD" : Return "ico_LayCN-Hidd16.bmp"
            Case "018_HATCH" : Return "ico_LayCN-schraf16.bmp"
            Case "018_TEXT" : Return "ico_LayCN-Text16.bmp"

            Case "025_CENT" : Return "ico_LayGrau-Cent16.bmp"
            ' 025_CONT returns the same Edge bitmap that Case Else returns.
            Case "025_CONT" : Return "ico_LayGrau-Edge16.bmp"
            Case "025_HIDD" : Return "ico_LayGrau-Hidd16.bmp"
            Case "025_HATCH" : Return "ico_LayGrau-schraf16.bmp"
            Case "025_TEXT" : Return "ico_LayGrau-Text16.bmp"

            Case "035_CENT" : Return "ico_LayAlu-Cent16.bmp"
            Case "035_CONT" : Return "ico_LayOn-Lgelb16.bmp"
            Case "035_HIDD" : Return "ico_LayAlu-Hidd16.bmp"
            Case "035_HATCH" : Return "ico_LayAlu-schraf16.bmp"
            Case "035_TEXT" : Return "ico_LayAlu-Text16.bmp"

            Case "050_CENT" : Return "ico_LayGlass-Cent16.bmp"
            Case "050_CONT" : Return "ico_LayGlass-Cont16.bmp"
            Case "050_HIDD" : Return "ico_LayGlass-Hidd16.bmp"
            Case "050_HATCH" : Return "ico_LayGlass-schraf16.bmp"
            Case "050_TEXT" : Return "ico_LayGlass-Text16.bmp"

            Case "070_CENT" : Return "ico_LaySteel-Cent16.bmp"
            Case "070_CONT" : Return "ico_LayOn-Lblau16.bmp"
            Case "070_HIDD" : Return "ico_LaySteel-Hidd16.bmp"
            Case "070_HATCH" : Return "ico_LaySteel-schraf16.bmp"
            Case "070_TEXT" : Return "ico_LaySteel-Text16.bmp"

            ' MVIEW and XLINE are single names without a suffix and borrow icons from the PL and
            ' WO families.
            Case "MVIEW" : Return "ico_LayPL-Cont16.bmp"

            Case "XLINE" : Return "ico_LayWood-Edge16.bmp"

            Case Else
                ' String.Contains is ordinal and case-sensitive, so a name with "Dimension"
                ' anywhere, such as "Dimensions_Old", gets the dimension icon, while "dimension"
                ' does not.
                If LayerName.Contains("Dimension") Then
                    Return "ico_LayOn-Bem16.bmp"
                End If
                ' The Length guard keeps Substring(0, 4) from throwing on names shorter than four
                ' characters: "DIM" skips the test, "DIM_A" matches and "dim_A" does not.
                If LayerName.Length > 3 AndAlso LayerName.Substring(0, 4) = "DIM_" Then
                    Return "ico_LayOn-Bem16.bmp"
                End If
                ' Every name not matched above, the empty string included, gets the grey Edge
                ' icon.
                Return "ico_LayGrau-Edge16.bmp"
        End Select


    End Function

    Private Sub ToolStripButtonReload_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButtonReload.Click
        ' Each click of the reload button runs Loading again.
        Loading()
    End Sub

    'Layer des selektierten Entities ändern
    Private Sub ChangeObjectLayers(ByVal Lay As String)
        ' Only GrxCAD.Runtime.Exception is caught here and in the inner block; the inner block
        ' reports its error on the command line. Other exception types still reach the caller.
        Try
            ' The document active at the time of the click is the one changed. The lock is taken
            ' before the transaction because this runs from a control event rather than a command,
            ' and writes to the database from there need the document locked.
            Dim aDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim aDB As Database = aDoc.Database
            Dim aEd As Editor = aDoc.Editor
            Dim sourceId As ObjectId

            Using aDocLock As DocumentLock = aDoc.LockDocument()
            'Start the transaction
            Using tr As Transaction = aDB.TransactionManager.StartTransaction()
                ' SelectImplied returns the selection made before the button was pressed and never
                ' prompts. With nothing selected the status is not OK, no entity is touched and
                ' the empty transaction still commits.
                Dim res As PromptSelectionResult = aEd.SelectImplied
                Dim selObj As SelectionSet = Nothing

                If res.Status = PromptStatus.OK Then
                    selObj = res.Value
                    If selObj.Count > 0 Then
                        ' If the layer table does not contain Lay, the loop is skipped without any
                        ' message and the transaction commits unchanged.
                        Try
                            'Open the Layer table for read
                            Dim lt As LayerTable = tr.GetObject(aDB.LayerTableId, _
                                                                OpenMode.ForRead)

                            ' Check that the target layer exists
                            If lt.Has(Lay) Then
                                    ' Entities are opened for write one at a time, but their new
                                    ' Layer values are only saved when the transaction commits
                                    ' after the loop.
                                    For i% = 0 To selObj.Count - 1
                                        sourceId = CType(selObj(i).ObjectId, ObjectId)
                                        ' If opening or changing an entity throws a CAD exception,
                                        ' the inner Catch ends the loop, reports the error and
                                        ' aborts the transaction, so no entity of the selection
                                        ' is moved.
                                        Dim Ent As Entity = CType(tr.GetObject(sourceId, _
                                                                               OpenMode.ForWrite), Entity)
                                        'Set the Entity's Layer property to the target layer
                                        Ent.Layer = Lay
                                    Next
                            End If
                        Catch ex As GrxCAD.Runtime.Exception
                            ' The leading vbLf starts the message on a fresh command-line line.
                            aEd.WriteMessage(vbLf & ex.Message)
                            tr.Abort()
                            ' Returning here skips Commit; leaving the Using blocks disposes the
                            ' transaction and then releases the document lock.
                            Return
                        End Try
                    End If
                End If

                'Commit the transaction
                tr.Commit()
            End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
End Class
