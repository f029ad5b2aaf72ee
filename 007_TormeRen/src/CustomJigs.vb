' Interactive drag operations (jigs) that let the user move, rotate or resize an entity while the
' editor previews it. Each class stores measurements of the entity taken before the drag, and its
' Update override writes the current jig state onto the previewed entity. The shared entry
' functions Rectang, Stretch and Jig build a jig from an existing entity and fill its measurements
' from the geometric extents. They then run Editor.Drag and return True only when the drag ends
' with OK. Any exception thrown inside them yields False. DragObject runs two drags in sequence,
' first for position and then for rotation, switching stages through mCurJigFactorNumber.
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports System
Imports System.Runtime.InteropServices

Imports Bricscad.Runtime
Imports Bricscad.DatabaseServices

Imports Teigha
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors

Partial Public Class DragObjectUcs
	Inherits EntityJig

	Dim BasePoint As Point3d
	Dim SecondPoint As Point3d
	''' <summary>
	''' Extent measurements filled in by Rectang: the diagonal from the minimum to the maximum
	''' corner, plus the width along X and the height along Y.
	''' </summary>
	Dim blkDiag As Double = 0
	Dim blkX As Double
	Dim blkY As Double
	Dim mScalefactor As Scale3d
	Dim mScaleMatrix As Matrix3d

	Sub New(ByVal ent As Entity)
		MyBase.New(ent)
	End Sub

	Protected Overrides Function Update() As Boolean
		CType(Me.Entity, Polyline).TransformBy(mScaleMatrix)
		Return True
	End Function

	Public Shared Function Rectang(ByVal ent As Polyline) As Boolean
		Try
			Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
			Dim ed As Editor = doc.Editor
			Dim jigBlock As DragObjectUcs
			Dim CUCS As CoordinateSystem3d

			jigBlock = New DragObjectUcs(ent)
			CUCS = ed.CurrentUserCoordinateSystem.CoordinateSystem3d

			Dim ext As Teigha.DatabaseServices.Extents3d = ent.GeometricExtents
			Dim ptMin As Point3d = ext.MinPoint
			Dim ptMax As Point3d = ext.MaxPoint
			' The base point is the lower-left corner of the extents. For example, extents from
			' (2,1) to (6,4) give blkX 4, blkY 3 and blkDiag 5.
			jigBlock.BasePoint = ptMin
			jigBlock.blkDiag = ptMin.DistanceTo(ptMax)
			jigBlock.blkX = ptMax.X - ptMin.X
			jigBlock.blkY = ptMax.Y - ptMin.Y

			Dim promptJig As PromptResult = ed.Drag(jigBlock)
			' Only OK returns True; any other status falls out of the Try, and the function
			' returns its default value of False.
			If promptJig.Status = PromptStatus.OK Then
				Return True
			End If
		Catch ex As System.Exception
			Return False
		End Try
	End Function
End Class

Partial Public Class StretchBlk
	Inherits EntityJig

	Dim blkDiag As Double = 0
	Dim BasePoint As Point3d
	''' <summary>
	''' Public so callers can read it directly or through GetLastPoint; Stretch initialises it to
	''' the far corner of the unrotated block.
	''' </summary>
	Public SecondPoint As Point3d
	Dim mScalefactor As Scale3d
	''' <summary>
	''' Holds the block's scale factors as they were before the drag began.
	''' </summary>
	Dim cScalefactor As Scale3d
	Dim blkX As Double
	Dim blkY As Double
	Dim blkAng As Double
	Dim csUCS As CoordinateSystem3d
	Sub New(ByVal ent As Entity)
		MyBase.New(ent)
	End Sub

	Public Function GetLastPoint() As Point3d
		Return SecondPoint
	End Function

	Protected Overrides Function Update() As Boolean
		Try
			' If the block rejects the scale with a Teigha exception, the thread pauses for 200 ms
			' and the function returns its default value of False.
			CType(Me.Entity, BlockReference).ScaleFactors = mScalefactor
			Return True
		Catch ex As Teigha.Runtime.Exception
			System.Threading.Thread.Sleep(200)
		End Try
	End Function

	Public Shared Function Stretch(ByVal ent As BlockReference) As Boolean
		Dim doc As Document
		Dim ed As Editor
		Try
			doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
			ed = doc.Editor

			Dim jigBlock As StretchBlk
			Dim CUCS As CoordinateSystem3d

			jigBlock = New StretchBlk(ent)
			CUCS = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
			jigBlock.csUCS = CUCS
			'Redimension Block
			If ent.IsDynamicBlock Then
				Dim vg As MsgBoxResult = MsgBox(txDynBlock, vbSystemModal Or vbYesNo, txTELVOVAN)
				If vg = vbNo Then
					Return False
				End If
			End If

			Dim ptOrg As Point3d = ent.Position
			' Rotating a copy back by minus the block's rotation, about the insertion point and
			' around the UCS Z axis, lines it up with the axes. Its extents then measure the
			' block's own width and height rather than a rotated bounding box.
			Dim m1 As Matrix3d = Matrix3d.Rotation(ent.Rotation * -1, CUCS.Zaxis, ptOrg)
			jigBlock.cScalefactor = ent.ScaleFactors

			Dim tent As BlockReference = CType(ent.GetTransformedCopy(m1), BlockReference)
			Dim ext As Teigha.DatabaseServices.Extents3d = tent.GeometricExtents
			Dim ptMax As Point3d = ext.MaxPoint
			' For example, an insertion point at (10,5) and an aligned maximum corner at (14,8)
			' give blkX 4, blkY 3 and blkDiag 5.
			jigBlock.blkDiag = ptOrg.DistanceTo(ptMax)
			jigBlock.BasePoint = ptOrg
			jigBlock.SecondPoint = ptMax
			jigBlock.blkAng = ent.Rotation
			' The copy exists only for measuring and is never added to the database, so it is
			' disposed of once the corner has been read.
			tent.Dispose()

			jigBlock.blkX = ptMax.X - ptOrg.X
			jigBlock.blkY = ptMax.Y - ptOrg.Y
			Dim promptJig As PromptResult = ed.Drag(jigBlock)
			If promptJig.Status = PromptStatus.OK Then
				Return True
			End If
		Catch ex As System.Exception
			Return False
		End Try
	End Function
End Class

Public Class DragObject
	Inherits EntityJig
	''' <summary>
	''' Drag stage: 1 samples the position and 2 samples the rotation; Jig advances it after each
	''' drag that is not cancelled.
	''' </summary>
	Public mCurJigFactorNumber As Integer = 1
	Dim blkDiag As Double = 0
	Dim blkX As Double
	Dim blkY As Double
	Dim mPosition As Point3d
	Dim mRotation As Double
	Dim mScalefactor As Scale3d

	Sub New(ByVal ent As Entity)
		MyBase.New(ent)
	End Sub

	Protected Overrides Function Update() As Boolean
		' Only the property for the current stage is written, so picking a rotation in stage 2
		' leaves the position chosen in stage 1 intact; stage numbers outside 1 to 3 report
		' failure.
		Select Case mCurJigFactorNumber
			Case 1
				CType(Me.Entity, BlockReference).Position = mPosition
				Exit Select
			Case 2
				CType(Me.Entity, BlockReference).Rotation = mRotation
				Exit Select
			Case 3
				Exit Select
			Case Else
				Return False
		End Select
		Return True
	End Function

	Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
		Select Case mCurJigFactorNumber
			Case 1
				Dim jigOpts As New JigPromptPointOptions(vbLf + "Block position:")
				Dim userInputPoint As PromptPointResult = prompts.AcquirePoint(jigOpts)
				If userInputPoint.Status = PromptStatus.Cancel Then
					Return SamplerStatus.Cancel
				ElseIf mPosition.Equals(userInputPoint.Value) Then
					Return SamplerStatus.NoChange
				Else
					mPosition = userInputPoint.Value
					Return SamplerStatus.OK
				End If
				Exit Select
			Case 2
				Dim jigOptsAng As New JigPromptAngleOptions(vbLf + "Block rotation angle:")
				' The angle is measured from the insertion point chosen in stage 1, so the rubber
				' band pivots there.
				jigOptsAng.BasePoint = CType(Me.Entity, BlockReference).Position
				jigOptsAng.UseBasePoint = True
				Dim userInputDist As PromptDoubleResult = prompts.AcquireAngle(jigOptsAng)
				If userInputDist.Status = PromptStatus.Cancel Then
					Return SamplerStatus.Cancel
				ElseIf userInputDist.Value.Equals(mRotation) Then
					Return SamplerStatus.NoChange
				Else
					mRotation = userInputDist.Value
					Return SamplerStatus.OK
				End If
				Exit Select
			Case 3
				Return SamplerStatus.OK
		End Select
		Return SamplerStatus.OK
	End Function

	Public Shared Function Jig(ByVal ent As BlockReference) As Boolean
		Try
			Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
			Dim ed As Editor = doc.Editor
			Dim jigBlock As DragObject
			jigBlock = New DragObject(ent)
			Dim promptJig As PromptResult
			Dim ptOrg As Point3d = ent.Position

			Dim ext As Teigha.DatabaseServices.Extents3d = ent.GeometricExtents
			Dim ptMax As Point3d = ext.MaxPoint
			jigBlock.blkX = ptMax.X - ptOrg.X
			jigBlock.blkY = ptMax.Y - ptOrg.Y
			jigBlock.blkDiag = ptOrg.DistanceTo(ptMax)

			Do
				promptJig = ed.Drag(jigBlock)
				' Cancel, Error or Other ends the sequence at once without advancing the stage.
				If promptJig.Status = PromptStatus.Cancel Or promptJig.Status = PromptStatus.Error _
				Or promptJig.Status = PromptStatus.Other Then
					Exit Do
				End If
			Loop While Math.Max(Threading.Interlocked.Increment(jigBlock.mCurJigFactorNumber), jigBlock.mCurJigFactorNumber - 1) < 3
			' The result reflects only the status of the last drag that ran.
			If promptJig.Status = PromptStatus.OK Then
				Return True
			End If
		Catch ex As System.Exception
			Return False
		End Try
	End Function

End Class
