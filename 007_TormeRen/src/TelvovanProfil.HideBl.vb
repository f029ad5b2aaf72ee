' Flags each point of a flat x,y list with 1 or 0 by checking it against two polylines, which are
' also flat x,y lists. GetMinMax separately returns the positions of the lowest and highest
' values. TelvovanHideBl runs TelvovanHideBlCheck on the first polyline starting from 1, then
' passes that result into the check on the second.
Imports System.Math
Imports Teigha.Core
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem
Imports Teigha.BoundaryRepresentation
Imports Teigha.Runtime


Partial Module TelvovanProfil

    ''' <summary>
    ''' Ties keep the first index because the comparisons are strict. An empty array fails on
    ''' PList(0).
    ''' </summary>
    Private Function GetMinMax(PList() As Double) As Integer()
        Dim MinMax(1) As Integer
        MinMax(0) = 0
        MinMax(1) = 0
        Dim lowe As Double = PList(0)
        Dim highe As Double = PList(0)
        For i As Integer = 0 To PList.Length - 1
            If PList(i) < lowe Then
                lowe = PList(i)
                MinMax(0) = i
            End If
            If PList(i) > highe Then
                highe = PList(i)
                MinMax(1) = i
            End If
        Next
        Return MinMax
    End Function

    Private Function TelvovanHideBl(PtList() As Double, PtList1() As Double, PtList2() As Double, Thick As Double) As Integer()

        Dim Hide(0) As Integer
        Hide(0) = 0
        Dim maxn As Integer = CInt(PtList.Length / 2)
        Dim pruefegewesen As Integer = 1
        For i As Integer = 0 To maxn - 1
            Dim Ptv0x As Double = PtList(i * 2) 'PIS
            Dim Ptv0y As Double = PtList(i * 2 + 1) 'POD
            ' A 0 from the first list makes matcheck 0 for every segment that follows, so the
            ' second check cannot bring the flag back to 1.
            pruefegewesen = TelvovanHideBlCheck(Ptv0x, Ptv0y, PtList1, Thick, 1)
            pruefegewesen = TelvovanHideBlCheck(Ptv0x, Ptv0y, PtList2, Thick, pruefegewesen)
            ' With no points, the loop never runs and the preset single 0 is returned.
            ReDim Preserve Hide(i)
            Hide(i) = pruefegewesen
        Next
        Return Hide
    End Function
    Private Function TelvovanHideBlCheck(ptv0x As Double, ptv0y As Double, PtList() As Double, Matd As Double, Px As Integer) As Integer
        Dim maxn As Integer = CInt(PtList.Length / 2)
        For i As Integer = 0 To maxn - 2
            Dim xs As Double = PtList(i * 2)
            Dim ys As Double = PtList(i * 2 + 1)
            Dim xe As Double = PtList(i * 2 + 2)
            Dim ye As Double = PtList(i * 2 + 3)
            ' Holds the flag as it was before this segment. The Matd rule applies only if no
            ' earlier segment has already set 0.
            Dim matcheck As Integer = Px
            'Liegt außerhalb
            If xs < ptv0x Or xe < ptv0x Then
                If ys < ptv0y And ye > ptv0y Then Px = 0
                If ys > ptv0y And ye < ptv0y Then Px = 0
            End If

            'Hohe Blöcke berücksichtigen
            If matcheck = 1 Then     'rechts x mehr eingerückt
                Dim a As Double = ys - ptv0y
                If a < 0 Then a = a * -1
                ' Example: point (5,5), segment (0,0)-(10,10), Matd 6. The crossing sets 0, then
                ' ye is 5 away and xe lies to the right, so Px returns to 1.
                If a < Matd And xs > ptv0x And a <> 0 Then Px = 1
                a = ye - ptv0y
                If a < 0 Then a = a * -1
                If a < Matd And xe > ptv0x And a <> 0 Then Px = 1

            End If

        Next
        Return Px
    End Function


End Module
