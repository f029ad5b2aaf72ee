Imports System.Threading
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

''' <summary>
''' Jig that applies a scale matrix to a polyline during a drag. Rectang runs it and reports the
''' outcome.
''' </summary>
Public Class DragObjectUcs
    Inherits EntityJig
    Dim BasePoint As Point3d
    Dim SecondPoint As Point3d
    Dim blkDiag As Double = 0.0
    Dim blkX As Double
    Dim blkY As Double

    Dim mScalefactor As Scale3d
    Dim mScaleMatrix As Matrix3d

    Public Sub New(ByVal ent As Entity)
        ' Call the base constructor specifying the entity to jig
        MyBase.New(ent)
    End Sub

    Protected Overrides Function Update() As Boolean
        ' TryCast yields Nothing for any entity that is not a Polyline, and this call then
        ' throws. Rectang only passes polylines.
        TryCast(Entity, Polyline).TransformBy(mScaleMatrix)
        Return True
    End Function

    ''' <summary>
    ''' Acquires the dragged corner and scales the polyline about BasePoint so that its diagonal
    ''' reaches that corner: each update scales by the new diagonal over the last one.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim opt As New JigPromptPointOptions(vbLf & "Corner:")
        opt.BasePoint = BasePoint
        opt.UseBasePoint = True
        Dim ppr As PromptPointResult = prompts.AcquirePoint(opt)
        If ppr.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
        Dim diag As Double = BasePoint.DistanceTo(ppr.Value)
        If ppr.Value.Equals(SecondPoint) Or diag = 0 Or blkDiag = 0 Then Return SamplerStatus.NoChange
        SecondPoint = ppr.Value
        mScaleMatrix = Matrix3d.Scaling(diag / blkDiag, BasePoint)
        blkDiag = diag
        Return SamplerStatus.OK
    End Function

    Public Shared Function Rectang(ByVal ent As Polyline) As Boolean
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim stret As New DragObjectUcs(ent)

            ' Get the current UCS
            Dim cs3d As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d

            ' Extents are aligned to the world axes. For example, min (0,0) and max (3,4) give
            ' blkX 3, blkY 4 and blkDiag 5.
            Dim ext As Extents3d = ent.GeometricExtents
            Dim ptMin As Point3d = ext.MinPoint
            Dim ptMax As Point3d = ext.MaxPoint
            stret.BasePoint = ptMin

            ' Get a linear distance from this
            stret.blkDiag = ptMin.DistanceTo(ptMax)
            stret.blkX = ptMax.X - ptMin.X
            stret.blkY = ptMax.Y - ptMin.Y

            ' Start the jig
            Dim res As PromptResult = ed.Drag(stret)

            ' True only when the drag ends with OK. Cancel or any other status gives False.
            If res.Status = PromptStatus.OK Then
                Return True
            Else
                Return False
            End If
        Catch
            ' Any exception, including having no active document, is returned as False instead
            ' of being raised.
            Return False
        End Try
    End Function
End Class


''' <summary>
''' Jig that drags a block reference by replacing its scale factors. Stretch runs it and reports
''' the outcome.
''' </summary>
Public Class StretchBlk
    Inherits EntityJig
    Dim blkDiag As Double = 0.0
    Dim BasePoint As Point3d
    Public SecondPoint As Point3d
    Dim mScalefactor As Scale3d
    Dim cScalefactor As Scale3d
    Dim blkX As Double
    Dim blkY As Double
    Dim blkAng As Double
    Dim csUCS As CoordinateSystem3d

    Public Sub New(ByVal ent As Entity)
        ' Call the base constructor specifying the entity to jig
        MyBase.New(ent)
    End Sub
    Public Function GetLastPoint() As Point3d
        Return SecondPoint
    End Function
    Protected Overrides Function Update() As Boolean

        Try
            ' A failed assignment is swallowed, and the thread waits 200 ms before the drag
            ' goes on.
            TryCast(Entity, BlockReference).ScaleFactors = mScalefactor
        Catch ex As Exception
            Thread.Sleep(200)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Acquires the dragged corner (kept in basCADComDotNET.TmpPoint for StretchBlock) and sets
    ''' the scale factors so that the block's far corner, measured along the block's own axes from
    ''' its insertion point, reaches it. A zero extent keeps the scale of that axis.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim opt As New JigPromptPointOptions(vbLf & "Corner:")
        opt.BasePoint = BasePoint
        opt.UseBasePoint = True
        Dim ppr As PromptPointResult = prompts.AcquirePoint(opt)
        If ppr.Status = PromptStatus.Cancel Then Return SamplerStatus.Cancel
        If ppr.Value.Equals(SecondPoint) Then Return SamplerStatus.NoChange
        SecondPoint = ppr.Value
        basCADComDotNET.TmpPoint = ppr.Value
        Dim v As Vector3d = BasePoint.GetVectorTo(ppr.Value).TransformBy(Matrix3d.Rotation(-blkAng, csUCS.Zaxis, Point3d.Origin))
        Dim sx As Double = cScalefactor.X
        Dim sy As Double = cScalefactor.Y
        If blkX <> 0 Then sx = cScalefactor.X * v.X / blkX
        If blkY <> 0 Then sy = cScalefactor.Y * v.Y / blkY
        mScalefactor = New Scale3d(sx, sy, cScalefactor.Z)
        Return SamplerStatus.OK
    End Function

    Public Shared Function Stretch(ByVal ent As BlockReference) As Boolean
        Try
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim stret As New StretchBlk(ent)

            ' Get the current UCS
            Dim cs3d As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
            stret.csUCS = cs3d

            Dim blkPos As Point3d = ent.Position

            ' Rotate back by the block's rotation around the UCS Z axis
            Dim blkMat As Matrix3d
            ' Undoing the rotation on a copy makes its extents follow the block's own axes, so
            ' ptMax is the far corner of the unrotated block.
            blkMat = Matrix3d.Rotation(ent.Rotation * -1, cs3d.Zaxis, blkPos)

            ' Keeps the scale the block had before the drag.
            stret.cScalefactor = ent.ScaleFactors
            Dim cEnt As BlockReference = CType(ent.GetTransformedCopy(blkMat), BlockReference)
            Dim ext As Extents3d = cEnt.GeometricExtents
            Dim ptMax As Point3d = ext.MaxPoint
            stret.blkDiag = blkPos.DistanceTo(ptMax)
            stret.BasePoint = blkPos
            stret.SecondPoint = ptMax
            stret.blkAng = ent.Rotation
            ' The copy only serves to measure extents, and ent keeps its own rotation.
            cEnt.Dispose()

            ' Get a linear distance from this
            stret.blkX = ptMax.X - blkPos.X
            ' Measured from the insertion point. For example, position (0,0) and corner (6,8)
            ' give blkX 6, blkY 8 and blkDiag 10.
            stret.blkY = ptMax.Y - blkPos.Y

            ' Start the jig
            If ed.Drag((stret)).Status = PromptStatus.OK Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try

    End Function

End Class
