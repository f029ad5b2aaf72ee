' Maps CAD layer names to 16-pixel bitmap icon file names and moves the drawing's pre-selected
' entities onto a named layer, as partial members of the clsLayers user control. GetIcon returns
' only a file name string, so the caller is responsible for loading the image. ChangeObjectLayers
' works on the active ZwCAD document through the document lock, a transaction and the layer table,
' in that order. The reload toolbar button hands off to the control's Loading routine.
Imports System.Windows.Forms

Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Matching is exact and case-sensitive, so "al_cent" does not match "AL_CENT" and falls
    ''' through to Case Else. Every path returns a non-empty file name, so callers never receive
    ''' Nothing.
    ''' </summary>
    Private Function GetIcon(ByVal LayerName As String) As String
        Select Case LayerName
            Case "AL_CENT"
                Return "ico_LayAlu-Cent16.bmp"
            Case "AL_CONT"
                Return "ico_LayAlu-Cont16.bmp"
            Case "AL_EDGE"
                Return "ico_LayAlu-Edge16.bmp"
            Case "AL_HIDD"
                Return "ico_LayAlu-Hidd16.bmp"
            Case "AL_HATCH"
                Return "ico_LayAlu-schraf16.bmp"
            Case "AL_TEXT"
                Return "ico_LayAlu-Text16.bmp"

            ' Each two-letter prefix group maps the same six suffixes (CENT, CONT, EDGE, HIDD,
            ' HATCH, TEXT) onto one icon family with matching endings. For example, "CN_HIDD"
            ' returns "ico_LayCN-Hidd16.bmp".
            Case "CN_CENT"
                Return "ico_LayCN-Cent16.bmp"
            Case "CN_CONT"
                Return "ico_LayCN-Cont16.bmp"
            Case "CN_EDGE"
                Return "ico_LayCN-Edge16.bmp"
            Case "CN_HIDD"
                Return "ico_LayCN-Hidd16.bmp"
            Case "CN_HATCH"
                Return "ico_LayCN-schraf16.bmp"
            Case "CN_TEXT"
                Return "ico_LayCN-Text16.bmp"

            Case "GL_CENT"
                Return "ico_LayGlass-Cent16.bmp"
            Case "GL_CONT"
                Return "ico_LayGlass-Cont16.bmp"
            Case "GL_EDGE"
                Return "ico_LayGlass-Edge16.bmp"
            Case "GL_HIDD"
                Return "ico_LayGlass-Hidd16.bmp"
            Case "GL_HATCH"
                Return "ico_LayGlass-schraf16.bmp"
            Case "GL_TEXT"
                Return "ico_LayGlass-Text16.bmp"

            Case "GM_CENT"
                Return "ico_LayGM-Cent16.bmp"
            Case "GM_CONT"
                Return "ico_LayGM-Cont16.bmp"
            Case "GM_EDGE"
                Return "ico_LayGM-Edge16.bmp"
            Case "GM_HIDD"
                Return "ico_LayGM-Hidd16.bmp"
            Case "GM_HATCH"
                Return "ico_LayGM-schraf16.bmp"
            Case "GM_TEXT"
                Return "ico_LayGM-Text16.bmp"

            Case "PL_CENT"
                Return "ico_LayPL-Cent16.bmp"
            Case "PL_CONT"
                Return "ico_LayPL-Cont16.bmp"
            Case "PL_EDGE"
                Return "ico_LayPL-Edge16.bmp"
            Case "PL_HIDD"
                Return "ico_LayPL-Hidd16.bmp"
            Case "PL_HATCH"
                Return "ico_LayPL-schraf16.bmp"
            Case "PL_TEXT"
                Return "ico_LayPL-Text16.bmp"

            Case "ST_CENT"
                Return "ico_LaySteel-Cent16.bmp"
            Case "ST_CONT"
                Return "ico_LaySteel-Cont16.bmp"
            Case "ST_EDGE"
                Return "ico_LaySteel-Edge16.bmp"
            Case "ST_HIDD"
                Return "ico_LaySteel-Hidd16.bmp"
            Case "ST_HATCH"
                Return "ico_LaySteel-schraf16.bmp"
            Case "ST_TEXT"
                Return "ico_LaySteel-Text16.bmp"

            Case "VI_CENT"
                Return "ico_LayVis-Cent16.bmp"
            Case "VI_CONT"
                Return "ico_LayVis-Cont16.bmp"
            Case "VI_EDGE"
                Return "ico_LayVis-Edge16.bmp"
            Case "VI_HIDD"
                Return "ico_LayVis-Hidd16.bmp"
            Case "VI_HATCH"
                Return "ico_LayVis-schraf16.bmp"
            Case "VI_TEXT"
                Return "ico_LayVis-Text16.bmp"

            Case "WA_CENT"
                Return "ico_LayWall-Cent16.bmp"
            Case "WA_CONT"
                Return "ico_LayWall-Cont16.bmp"
            Case "WA_EDGE"
                Return "ico_LayWall-Edge16.bmp"
            Case "WA_HIDD"
                Return "ico_LayWall-Hidd16.bmp"
            Case "WA_HATCH"
                Return "ico_LayWall-schraf16.bmp"
            Case "WA_TEXT"
                Return "ico_LayWall-Text16.bmp"

            Case "WO_CENT"
                Return "ico_LayWood-Cent16.bmp"
            Case "WO_CONT"
                Return "ico_LayWood-Cont16.bmp"
            Case "WO_EDGE"
                Return "ico_LayWood-Edge16.bmp"
            Case "WO_HIDD"
                Return "ico_LayWood-Hidd16.bmp"
            Case "WO_HATCH"
                Return "ico_LayWood-schraf16.bmp"
            Case "WO_TEXT"
                Return "ico_LayWood-Text16.bmp"

            ' The numeric-prefix groups reuse the letter-group icon families except for some CONT
            ' entries. For example, "018_HIDD" returns the same file as "CN_HIDD". Only 018 has a
            ' POINT case. None of the numeric groups has an EDGE case, so "025_EDGE" reaches the
            ' default.
            Case "018_CENT"
                Return "ico_LayCN-Cent16.bmp"
            Case "018_CONT"
                Return "ico_LayOn-Lrot16.bmp"
            Case "018_POINT"
                Return "ico_LayOn-Lrot16.bmp"
            Case "018_HIDD"
                Return "ico_LayCN-Hidd16.bmp"
            Case "018_HATCH"
                Return "ico_LayCN-schraf16.bmp"
            Case "018_TEXT"
                Return "ico_LayCN-Text16.bmp"

            Case "025_CENT"
                Return "ico_LayGrau-Cent16.bmp"
            Case "025_CONT"
                Return "ico_LayGrau-Edge16.bmp"
            Case "025_HIDD"
                Return "ico_LayGrau-Hidd16.bmp"
            Case "025_HATCH"
                Return "ico_LayGrau-schraf16.bmp"
            Case "025_TEXT"
                Return "ico_LayGrau-Text16.bmp"

            Case "035_CENT"
                Return "ico_LayAlu-Cent16.bmp"
            Case "035_CONT"
                Return "ico_LayOn-Lgelb16.bmp"
            Case "035_HIDD"
                Return "ico_LayAlu-Hidd16.bmp"
            Case "035_HATCH"
                Return "ico_LayAlu-schraf16.bmp"
            Case "035_TEXT"
                Return "ico_LayAlu-Text16.bmp"

            Case "050_CENT"
                Return "ico_LayGlass-Cent16.bmp"
            Case "050_CONT"
                Return "ico_LayGlass-Cont16.bmp"
            Case "050_HIDD"
                Return "ico_LayGlass-Hidd16.bmp"
            Case "050_HATCH"
                Return "ico_LayGlass-schraf16.bmp"
            Case "050_TEXT"
                Return "ico_LayGlass-Text16.bmp"

            Case "070_CENT"
                Return "ico_LaySteel-Cent16.bmp"
            Case "070_CONT"
                Return "ico_LayOn-Lblau16.bmp"
            Case "070_HIDD"
                Return "ico_LaySteel-Hidd16.bmp"
            Case "070_HATCH"
                Return "ico_LaySteel-schraf16.bmp"
            Case "070_TEXT"
                Return "ico_LaySteel-Text16.bmp"

            ' These two standalone names borrow icons from the PL and WO families rather than
            ' having their own.
            Case "MVIEW"
                Return "ico_LayPL-Cont16.bmp"
            Case "XLINE"
                Return "ico_LayWood-Edge16.bmp"

            ' Any unlisted name containing "Dimension" anywhere, or starting with "DIM_", gets the
            ' dimension icon. Both checks are case-sensitive.
            Case Else
                If LayerName.Contains("Dimension") Then
                    Return "ico_LayOn-Bem16.bmp"
                ElseIf LayerName.Length > 3 Then
                    If LayerName.Substring(0, 4) = "DIM_" Then
                        Return "ico_LayOn-Bem16.bmp"
                    End If
                End If
                ' This is the fallback for every other name. It is the same file that "025_CONT"
                ' returns.
                Return "ico_LayGrau-Edge16.bmp"
        End Select
    End Function

    ''' <summary>
    ''' Re-runs Loading each time the reload button is clicked.
    ''' </summary>
    Private Sub ToolStripButtonReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReload.Click
        Loading()
    End Sub

    ''' <summary>
    ''' Reassigns the entities the user selected before this call (the implied or pickfirst
    ''' selection) to layer Lay. If nothing is pre-selected, the selection is empty, or Lay does not
    ''' exist in the layer table, no entity is changed.
    ''' </summary>
    Private Sub ChangeObjectLayers(ByVal Lay As String)
        Try
            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = doc.Database
            Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = doc.Editor
            ' SelectImplied reads the existing selection without prompting. A status other than OK
            ' means nothing was pre-selected, and the method then ends without any message.
            Dim AX As ZwSoft.ZwCAD.EditorInput.PromptSelectionResult = ed.SelectImplied
            Dim SSet As ZwSoft.ZwCAD.EditorInput.SelectionSet = Nothing
            If AX.Status = ZwSoft.ZwCAD.EditorInput.PromptStatus.OK Then
                SSet = AX.Value
                Dim n As Integer
                If SSet.Count > 0 Then
                    Try
                        ' The lock is required because this runs from a control event rather than
                        ' a command, and writing to the database outside a command needs the
                        ' document locked.
                        Using _DocumentLock As ZwSoft.ZwCAD.ApplicationServices.DocumentLock = doc.LockDocument()
                        Using tr As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                            Dim acLyrTbl As ZwSoft.ZwCAD.DatabaseServices.LayerTable
                            acLyrTbl = tr.GetObject(db.LayerTableId, _
                                                              ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
                            ' Checking the layer table first prevents assigning a layer name that
                            ' does not exist. When the check fails, the loop is skipped but the
                            ' empty transaction still commits.
                            If acLyrTbl.Has(Lay) Then
                                    For n = 0 To SSet.Count - 1
                                        Dim Id As ZwSoft.ZwCAD.DatabaseServices.ObjectId = SSet.Item(n).ObjectId
                                        ' Each entity is opened for write inside the single
                                        ' transaction. If any open or assignment throws, Commit is
                                        ' never reached and disposing the transaction aborts it,
                                        ' so none of the entities keep the new layer.
                                        Dim acEnt As ZwSoft.ZwCAD.DatabaseServices.Entity = tr.GetObject(Id, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
                                        acEnt.Layer = Lay
                                    Next

                            End If
                            ' Commit makes all the layer changes persistent together. Without it,
                            ' the Using block would abort the transaction when it disposes it.
                            tr.Commit()
                            tr.Dispose()
                        End Using
                        End Using
                    Catch Zex As ZwSoft.ZwCAD.Runtime.Exception
                        ' ZwCAD errors from the lock, transaction or entity writes are shown to
                        ' the user here and are not passed to the caller.
                        MessageBox.Show(Zex.Message)
                    End Try
                Else
                End If
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
        End Try
    End Sub

End Class
