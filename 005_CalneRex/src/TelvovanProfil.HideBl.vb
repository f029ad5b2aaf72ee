' Marks each point of a flat x,y list as visible (1) or hidden (0) by two other polylines, also
' flat x,y lists, and finds the indices of a list's extremes. The result against the first
' polyline seeds the check against the second.
Imports System.Math
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports TelvovanSystem.TelvovanMath
Partial Module TelvovanProfil

#Region " Support Functions "

    ''' <summary>
    ''' Strict comparisons keep the first of equal values; the array needs at least one element.
    ''' </summary>
    Friend Function GetMinMax(ByVal PList() As Double) As Integer()
        Dim Minx As Double
        Dim MaxX As Double
        Dim RetList(1) As Integer

        RetList(0) = 0
        RetList(1) = 0
        Minx = PList(0)
        MaxX = PList(0)

        For i As Integer = 0 To (PList.Length - 1)
            If PList(i) < Minx Then Minx = PList(i) : RetList(0) = i
            If PList(i) > MaxX Then MaxX = PList(i) : RetList(1) = i
        Next

        Return RetList
    End Function

    Friend Function TelvovanHideBl(ByVal PtList() As Double, ByVal PtList1() As Double, _
                               ByVal PtList2() As Double, ByVal Thick As Double) As Integer()
        Dim RetList(0) As Integer
        Dim Px As Integer
        Dim N As Integer
        Dim ptv0x As Double
        Dim ptv0y As Double

        RetList(0) = 0
        ' Coordinates come in x,y pairs, so N counts points; with none, the result is a single 0.
        N = CInt(PtList.Length / 2)
        Px = 1

        For i As Integer = 0 To (N - 1)

            ptv0x = PtList(i * 2)
            ptv0y = PtList(i * 2 + 1)
            Px = TelvovanHideBlCheck(ptv0x, ptv0y, PtList1, Thick, 1)
            ' A point hidden by PtList1 enters this call as 0 and stays hidden.
            Px = TelvovanHideBlCheck(ptv0x, ptv0y, PtList2, Thick, Px)

            ReDim Preserve RetList(i)
            RetList(i) = Px
        Next
        Return RetList
    End Function

    Private Function TelvovanHideBlCheck(ByVal ptv0x As Double, ByVal ptv0y As Double, _
                                    ByVal PtList() As Double, ByVal Matd As Double, _
                                    ByVal Px As Integer) As Integer
        Dim N As Integer
        Dim ptx1 As Double
        Dim pty1 As Double
        Dim ptx2 As Double
        Dim pty2 As Double
        Dim RetVal As Integer
        Dim Math1 As Double
        Dim Math2 As Double


        N = CInt(PtList.Length / 2)

        For i As Integer = 0 To (N - 2)
            ptx1 = PtList(i * 2)
            pty1 = PtList(i * 2 + 1)
            ptx2 = PtList(i * 2 + 2)
            pty2 = PtList(i * 2 + 3)
            RetVal = Px
            ' A segment with an end left of the point that strictly crosses its y hides it; an end
            ' level with the point does not.
            If ptx1 < ptv0x Or ptx2 < ptv0x Then
                If pty1 < ptv0y And pty2 > ptv0y Then Px = 0
                If pty1 > ptv0y And pty2 < ptv0y Then Px = 0
            End If

            ' Restoring runs only if the point was visible when this segment began. Example: point
            ' (5,0), segment (0,-1)-(10,1), Matd 2: the crossing sets 0, then the right end, 1
            ' away in y, sets 1 again.
            If RetVal = 1 Then
                Math1 = pty1 - ptv0y
                If Math1 < 0 Then Math1 *= -1
                Math2 = pty2 - ptv0y
                If Math2 < 0 Then Math2 *= -1
                ' Each end is tested with its own x. An end within Matd in y, but not level with
                ' the point, restores it.
                If Math1 < Matd And ptx1 > ptv0x And Math1 <> 0 Then Px = 1
                If Math2 < Matd And ptx2 > ptv0x And Math2 <> 0 Then Px = 1
            End If
        Next
        Return Px
    End Function


#End Region

End Module
