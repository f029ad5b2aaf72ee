' Lets the user place a block reference interactively in two drag steps: first its insertion
' point, then its rotation around that point. Jig calls the editor's Drag once per step and raises
' mCurJigFactorNumber between calls. Sampler reads the cursor input for the current step into
' mPosition or mRotation, and Update copies that value onto the dragged block so the preview
' follows the cursor. A cancel in either step ends the jig.
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices

Public Class DragObject
    Inherits ZwSoft.ZwCAD.EditorInput.EntityJig

    ''' <summary>
    ''' Current step: 1 is position, 2 is rotation. Update reports failure for any value outside 1
    ''' to 3.
    ''' </summary>
    Public mCurJigFactorNumber As Integer = 1
    Dim blkDiag As Double = 0, blkX As Double, blkY As Double
    Dim mPosition As Point3d
    Dim mRotation As Double
    Dim mScalefactor As Scale3d

    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub
    Protected Overrides Function Update() As Boolean
        Select Case mCurJigFactorNumber
            Case 1 'drag translation
                TryCast(Entity, BlockReference).Position = mPosition
            Case 2 'drag rotation
                TryCast(Entity, BlockReference).Rotation = mRotation
            Case 3
            Case Else
                Return False
        End Select
        Return True
    End Function
    Protected Overrides Function Sampler(ByVal prompts As ZwSoft.ZwCAD.EditorInput.JigPrompts) As ZwSoft.ZwCAD.EditorInput.SamplerStatus
        Select Case mCurJigFactorNumber
            Case 1 'First prompt to get the center position. Use JigPromptPointOptions to define its behavior.
                Dim pointOpt As New ZwSoft.ZwCAD.EditorInput.JigPromptPointOptions(vbLf & "Block position:")
                ' Acquire the point.
                Dim ppr As PromptPointResult = prompts.AcquirePoint(pointOpt)
                If ppr.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
                Dim pointVal As Point3d = ppr.Value
                ' Returning NoChange for an unmoved cursor spares a redraw. mPosition starts at
                ' the origin, so a first sample at the origin counts as unchanged.
                If pointVal.Equals(mPosition) Then
                    Return SamplerStatus.NoChange
                Else
                    Me.mPosition = ppr.Value
                End If
                Return SamplerStatus.OK
            Case 2 'Second prompt to get the rotated angle with the basepoint and useBasePoint specified is true.
                Dim angleJigOpt As New JigPromptAngleOptions(vbLf & "Block rotation angle:")
                ' The angle is measured from the point fixed in step 1, since Update has already
                ' moved the block there.
                angleJigOpt.BasePoint = TryCast(Entity, BlockReference).Position
                angleJigOpt.UseBasePoint = True
                Dim pr2 As PromptDoubleResult = prompts.AcquireAngle(angleJigOpt)
                If pr2.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
                Dim sf As Double = pr2.Value
                If sf.Equals(Me.mRotation) Then
                    Return SamplerStatus.NoChange
                Else
                    Me.mRotation = pr2.Value
                End If
                Return SamplerStatus.OK
            Case 3
        End Select
        Return SamplerStatus.OK
    End Function
    Public Shared Function Jig(ByVal ent As BlockReference) As Boolean
        Try
            Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim dragger As DragObject = New DragObject(ent)
            Dim curPos As Point3d = ent.Position
            Dim blkExt As Extents3d = ent.GeometricExtents
            Dim MaxPoint As Point3d = blkExt.MaxPoint
            Dim pres As PromptResult
            ' Searching extends of elements by maxpoint 
            dragger.blkX = MaxPoint.X - curPos.X
            dragger.blkY = MaxPoint.Y - curPos.Y
            dragger.blkDiag = curPos.DistanceTo(MaxPoint)

            ' The loop condition raises the step after each drag and keeps the larger of the new
            ' step and the old one, which is the new step. From 1 it becomes 2 and the rotation
            ' drag follows; from 2 it becomes 3 and the loop ends.
            Do
                pres = ed.Drag(dragger)
                ' A keyword also ends the jig, and the result is then False.
                If pres.Status = PromptStatus.Cancel Or pres.Status = PromptStatus.Error Or pres.Status = PromptStatus.Keyword Then Exit Do
            Loop While Math.Max(System.Threading.Interlocked.Increment(dragger.mCurJigFactorNumber), dragger.mCurJigFactorNumber - 1) <= 2

            ' True only when the last drag finished with OK.
            Return pres.Status = PromptStatus.OK
        Catch
            ' Any exception is returned as False instead of reaching the caller.
            Return False
        End Try
    End Function
End Class
