' Static geometry helpers for stair calculations. They step from a point along an angle, add the
' rise over a horizontal run, and convert late-bound coordinate arrays and 2D/3D points into ZwCAD
' geometry types.
#Region "Imports"

Imports ZwSoft.ZwCAD.BoundaryRepresentation
Imports CExt = MBA_Lib.clsExtensions
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Runtime

#End Region

Public Class clsStairCalc
	
	''' <summary>
	''' The angle is in radians. Example: start (0,0), angle π/2 and length 3 give about (0,3).
	''' </summary>
	Public Shared Function Mba2D(ByVal Start As Point2d, ByVal WInkel As Double, ByVal Laenge As Double) As Point2d
		
		Return Start + New ZwSoft.ZwCAD.Geometry.Vector2d(Math.Cos(WInkel) * Laenge, Math.Sin(WInkel) * Laenge)
		
	End Function
	
	''' <summary>
	''' Adds the rise for the horizontal run Laenge at slope angle WInkel in radians. Example: π/4
	''' and run 200 add 200.
	''' </summary>
	Public Shared Function Mba3Dy(ByVal Start As Double, ByVal WInkel As Double, ByVal Laenge As Double) As Double
		
		Return Start + Math.Tan(WInkel) * Laenge
		
	End Function
	
	Public Shared Function Mba3Dz(ByVal Start As Double, ByVal WInkel As Double, ByVal Laenge As Double) As Double
		
		Return Start + Math.Tan(WInkel) * Laenge
		
	End Function
	
    ''' <summary>
    ''' Reads indexes 0 to 2 of a late-bound array as Double, so the input needs at least three
    ''' elements.
    ''' </summary>
    Public Shared Function MbaPointConv(ByVal Punkt As Object) As ZwSoft.ZwCAD.Geometry.Point3d
        
        Return New ZwSoft.ZwCAD.Geometry.Point3d(CDbl(Punkt(0)), CDbl(Punkt(1)), CDbl(Punkt(2)))
        
    End Function
    
    Public Shared Function MbaVectorConv(ByVal Punkt As Object) As ZwSoft.ZwCAD.Geometry.Vector3d
        
        Return New ZwSoft.ZwCAD.Geometry.Vector3d(CDbl(Punkt(0)), CDbl(Punkt(1)), CDbl(Punkt(2)))
        
    End Function
	
	''' <summary>
	''' Drops Z; the overload below adds Z = 0.
	''' </summary>
	Public Shared Function Mba2DPointConv(ByVal Punkt As ZwSoft.ZwCAD.Geometry.Point3d) As ZwSoft.ZwCAD.Geometry.Point2d
		
		Return New ZwSoft.ZwCAD.Geometry.Point2d(Punkt.x, Punkt.y)
		
	End Function
	
	Public Shared Function Mba2DPointConv(ByVal Punkt As ZwSoft.ZwCAD.Geometry.Point2d) As ZwSoft.ZwCAD.Geometry.Point3d
		
        Return New ZwSoft.ZwCAD.Geometry.Point3d(Punkt.x, Punkt.y, 0)
		
	End Function
	
	Public Shared Function Mba2DPointConv(ByVal Punkt As Object) As ZwSoft.ZwCAD.Geometry.Point2d
        
        Return New ZwSoft.ZwCAD.Geometry.Point2d(CDbl(Punkt(0)), CDbl(Punkt(1)))
        
    End Function
    
    ''' <summary>
    ''' The vector from Start to ende.
    ''' </summary>
    Public Shared Function MbaVector3d(Start As Point3d, ende As Point3d) As ZwSoft.ZwCAD.Geometry.Vector3d
      
            Return (ende - Start)
        
    End Function
	
End Class
