' Computes a 0/1 flag for each x,y point in a flat coordinate list by testing it against two
' polylines, also given as flat x,y lists. The flag from the first polyline seeds the check on the
' second. GetMinMax returns the indices of the first minimum and the first maximum.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module TelvovanProfil
	Private Function GetMinMax(ByVal PList() As Double) As Integer()
		''--- MinMax Index
		Dim A(1) As Integer, MinValue, MaxValue As Double
		Dim i As Integer
		A(0) = 0 : A(1) = 0
		' An empty list throws here. Ties keep the earlier index because the comparisons are
		' strict.
		MinValue = PList(0) : MaxValue = PList(0)
		For i = 0 To PList.Length - 1
			If PList(i) < MinValue Then MinValue = PList(i) : A(0) = i
			If PList(i) > MaxValue Then MaxValue = PList(i) : A(1) = i
		Next
		Return A
	End Function

	Private Function TelvovanHideBl(ByVal PtList() As Double, ByVal PtList1() As Double, ByVal PtList2() As Double, ByVal Thick As Double) As Integer()
		''--- Prüfen, dass die erste oder die zweite Position nicht die ausgeblendete Pos. ist
		Dim mX, mY As Double
		Dim i, Px, Idx As Integer
		Dim Pa(0) As Integer
		' An empty point list still returns one element, 0.
		Pa(0) = 0 : Idx = PtList.Length / 2
		Px = 1
		For i = 0 To Idx - 1
			mX = PtList(i * 2) : mY = PtList(i * 2 + 1)
			Px = TelvovanHideBlCheck(mX, mY, PtList1, Thick, 1)
			Px = TelvovanHideBlCheck(mX, mY, PtList2, Thick, Px)
			ReDim Preserve Pa(i) : Pa(i) = Px
		Next
		Return Pa
	End Function

	Private Function TelvovanHideBlCheck(ByVal ptv0x As Double, ByVal ptv0y As Double, ByVal PtList() As Double, ByVal Matd As Double, ByVal Px As Integer) As Integer
		Dim LPT1X, LPT1Y, LPT0X, LPT0Y As Double
		Dim i, Idx, X1 As Integer
		Dim yy As Double
		Idx = PtList.Length / 2
		For i = 0 To Idx - 2
			LPT0X = PtList(i * 2) : LPT0Y = PtList(i * 2 + 1)
			LPT1X = PtList(i * 2 + 2) : LPT1Y = PtList(i * 2 + 3)
			X1 = Px
			''--- Px1 liegt auf der Linie ------------------------------------------------------------
			If LPT0X < ptv0x Or LPT1X < ptv0x Then
				' The flag is cleared when an endpoint lies left of the point and the segment
				' strictly spans its y.
				If LPT0Y < ptv0y And LPT1Y > ptv0y Then Px = 0
				If LPT0Y > ptv0y And LPT1Y < ptv0y Then Px = 0
			End If
			''-----------------------------------------------------------------------------------------
			If X1 = 1 Then
				yy = LPT0Y - ptv0y : If yy < 0 Then yy *= -1
				If yy < Matd And LPT0X > ptv0x And yy <> 0 Then Px = 1
				yy = LPT1Y - ptv0y : If yy < 0 Then yy *= -1
				If yy < Matd And LPT1X > ptv0x And yy <> 0 Then Px = 1
			End If
		Next
		Return Px
	End Function

End Module
