' Interactive drag helpers for the editor, each built on an entity jig that redraws an entity
' while the user moves the cursor. Each shared entry function gets the active document's editor,
' measures the entity's geometric extents to give its jig sizes, runs Editor.Drag and returns a
' Boolean, turning any exception into False. The polyline and block-scale jigs apply a stored
' matrix or stored scale factors in Update. The move-and-rotate jig runs two drag passes in turn,
' position first and then rotation, and a shared stage counter selects which one is active.
Imports gcad = GrxCAD.Runtime
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Colors
Imports GrxCAD.Gra

''' <summary>
''' Jig for a polyline whose base, width, height and diagonal come from the box between its extents'
''' min and max points.
''' </summary>
Public Class DragObjectUcs
    Inherits GrxCAD.EditorInput.EntityJig

    Dim BasePoint As Point3d
    Dim SecondPoint As Point3d
    Dim blkDiag As Double = 0, blkX As Double, blkY As Double
    Dim mScalefactor As Scale3d
    Dim mScaleMatrix As Matrix3d

    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)

    End Sub
    ''' <summary>
    ''' Applies the stored scale matrix to the polyline on each redraw, and the cast assumes the
    ''' jigged entity is a Polyline.
    ''' </summary>
    Protected Overrides Function Update() As Boolean

        TryCast(Entity, GrxCAD.DatabaseServices.Polyline).TransformBy(mScaleMatrix)

    End Function
    ''' <summary>
    ''' Returns True only when the user ends the drag with an OK status, and any exception during
    ''' setup or dragging returns False.
    ''' </summary>
    Public Shared Function Rectang(ByVal ent As Polyline) As Boolean
        Try
            Dim pr As PromptResult
            Dim ed As Editor = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim stretch As New DragObjectUcs(ent)
            Dim csUCS As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d

            Dim blkExt As Extents3d = ent.GeometricExtents
            Dim minPoint As Point3d = blkExt.MinPoint
            Dim maxPoint As Point3d = blkExt.MaxPoint
            stretch.BasePoint = minPoint

            ' Diagonal of the extents box, for example min (0,0,0) and max (3,4,0) give 5, with
            ' blkX 3 and blkY 4.
            stretch.blkDiag = minPoint.DistanceTo(maxPoint)

            stretch.blkX = maxPoint.X - minPoint.X
            stretch.blkY = maxPoint.Y - minPoint.Y

            pr = ed.Drag(stretch)
            Return pr.Status = PromptStatus.OK
        Catch
            Return False
        End Try
    End Function
End Class
''' <summary>
''' Jig that rescales a block reference by replacing its scale factors, with the block measured in
''' its own unrotated frame.
''' </summary>
Public Class StretchBlk
    Inherits GrxCAD.EditorInput.EntityJig

    Dim blkDiag As Double = 0
    Dim BasePoint As Point3d
    ''' <summary>
    ''' Public so that callers can read the far corner through GetLastPoint after the drag.
    ''' </summary>
    Public SecondPoint As Point3d
    Dim mScalefactor As Scale3d
    Dim cScalefactor As Scale3d
    Dim blkX As Double, blkY As Double, blkAng As Double
    Dim csUCS As CoordinateSystem3d

    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub
    Function GetLastPoint() As Point3d
        Return SecondPoint
    End Function
    Protected Overrides Function Update() As Boolean
        ' The scale factors are replaced outright, not multiplied, and the block's values from
        ' before the drag are kept in cScalefactor.
        TryCast(Entity, BlockReference).ScaleFactors = mScalefactor
    End Function
    Public Shared Function Stretch(ByVal ent As BlockReference) As Boolean
        Try
            Dim pr As PromptResult
            Dim ed As Editor = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim stretchJig As New StretchBlk(ent)
            Dim csUCS As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
            stretchJig.csUCS = csUCS

            ' A dynamic block needs the user's confirmation first, and answering No returns False
            ' before any drag starts.
            If ent.IsDynamicBlock Then
                Dim vbRes As Integer = MsgBox(txDynBlock, vbSystemModal + vbYesNo, txTELVOVAN)
                If vbRes = vbNo Then Return False
            End If

            '    ' Get the position of the insert block reference object.
            Dim position As Point3d = ent.Position

            ' Undoing the block's rotation about the UCS Z axis through its insertion point gives
            ' an axis-aligned copy, so its extents give the block's own width and height rather
            ' than a rotated bounding box.
            Dim blockMatrix As Matrix3d = Matrix3d.Rotation(ent.Rotation * -1, csUCS.Zaxis, position)
            stretchJig.cScalefactor = ent.ScaleFactors
            ' Create a copy of the block reference and get its extends.
            Dim blkCopy As BlockReference = ent.GetTransformedCopy(blockMatrix)
            Dim blkExt As Extents3d = blkCopy.GeometricExtents
            Dim MaxPoint As Point3d = blkExt.MaxPoint

            ' Example: a block at (0,0) whose unrotated copy reaches a max of (4,2) gives blkX 4,
            ' blkY 2 and a diagonal of about 4.47.
            stretchJig.blkDiag = position.DistanceTo(MaxPoint)
            stretchJig.BasePoint = position
            stretchJig.SecondPoint = MaxPoint
            stretchJig.blkAng = ent.Rotation
            ' The copy is only used for measuring and is disposed once its extents have been read.
            blkCopy.Dispose()

            ' Searching extends of elements by maxpoint 
            stretchJig.blkX = MaxPoint.X - position.X
            stretchJig.blkY = MaxPoint.Y - position.Y

            ' Drag the block reference.
            pr = ed.Drag(stretchJig)
            Return pr.Status = PromptStatus.OK
        Catch
            Return False
        End Try
    End Function
End Class
''' <summary>
''' Two-stage jig that first moves a block reference and then rotates it, with mCurJigFactorNumber
''' choosing the stage; the counter starts at 1 and Jig advances it between drags.
''' </summary>
Public Class DragObject
    Inherits GrxCAD.EditorInput.EntityJig

    Public mCurJigFactorNumber As Integer = 1
    Dim blkDiag As Double = 0, blkX As Double, blkY As Double
    Dim mPosition As Point3d
    Dim mRotation As Double
    Dim mScalefactor As Scale3d

    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub
    Protected Overrides Function Update() As Boolean
        ' Stage 1 writes only the position and stage 2 only the rotation, so the position chosen
        ' in the first pass stays fixed while rotating.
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
    Protected Overrides Function Sampler(ByVal prompts As GrxCAD.EditorInput.JigPrompts) As GrxCAD.EditorInput.SamplerStatus
        Select Case mCurJigFactorNumber
            Case 1 'First prompt to get the center position. Use JigPromptPointOptions to define its behavior.
                Dim pointOpt As New GrxCAD.EditorInput.JigPromptPointOptions(vbLf & "Block position:")
                ' Acquire the point.
                Dim ppr As PromptPointResult = prompts.AcquirePoint(pointOpt)
                If ppr.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
                Dim pointVal As Point3d = ppr.Value
                ' Returning NoChange for an unchanged point lets the jig skip a redundant update
                ' and redraw.
                If pointVal.Equals(mPosition) Then
                    Return SamplerStatus.NoChange
                Else
                    Me.mPosition = ppr.Value
                End If
                Return SamplerStatus.OK
            Case 2 'Second prompt to get the rotated angle with the basepoint and useBasePoint specified is true.
                Dim angleJigOpt As New JigPromptAngleOptions(vbLf & "Block rotation angle:")
                ' The angle is measured around the block's current position, which stage 1 has
                ' already set through Update.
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
            Dim ed As GrxCAD.EditorInput.Editor = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim dragger As DragObject = New DragObject(ent)
            Dim curPos As Point3d = ent.Position
            Dim blkExt As Extents3d = ent.GeometricExtents
            Dim MaxPoint As Point3d = blkExt.MaxPoint
            Dim pres As PromptResult
            ' Searching extends of elements by maxpoint 
            dragger.blkX = MaxPoint.X - curPos.X
            dragger.blkY = MaxPoint.Y - curPos.Y
            dragger.blkDiag = curPos.DistanceTo(MaxPoint)

            ' The loop condition increments the stage and keeps the new value, since Math.Max of n
            ' and n-1 is n. After the first drag the stage becomes 2 and the loop repeats for
            ' rotation, and after the second it becomes 3 and the loop ends. Cancel, Error or
            ' Keyword stops the sequence early.
            Do
                pres = ed.Drag(dragger)
                If pres.Status = PromptStatus.Cancel Or pres.Status = PromptStatus.Error Or pres.Status = PromptStatus.Keyword Then Exit Do
            Loop While Math.Max(System.Threading.Interlocked.Increment(dragger.mCurJigFactorNumber), dragger.mCurJigFactorNumber - 1) <= 2

            ' The result reflects only the last drag run, so a cancelled rotation returns False
            ' even though the position was already set on the entity.
            Return pres.Status = PromptStatus.OK
        Catch
            Return False
        End Try
    End Function
End Class
