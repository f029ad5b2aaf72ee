Partial Module MbaProfil

    ''' <summary>
    ''' Visibility of the edge lines of a sheet view. Written from its caller MBA_Sheet2: Pl is one
    ''' face of the sheet section (flat x,y coordinates, the section line or its offset by the
    ''' thickness); Ltdef_Ble gives one view line per vertex of Pl at the vertex's Y level, and
    ''' Pside puts line i on the hidden layer when flag i is 0 and on the edge layer otherwise.
    ''' The sheet's cross-section is the area between Section and Ext (the section line and its
    ''' offset). The view looks along the X axis from the -X side: a vertex's line is hidden (0)
    ''' when the cross-section has material at the vertex's level on the -X side of the vertex,
    ''' otherwise visible (1). Thick sets the tolerance (a thousandth of the thickness).
    ''' Example: a Z-shaped sheet whose upper leg lies right of the web shows the vertices of the
    ''' web and of the lower leg and hides the far end of the upper leg only where the web is in
    ''' front of it.
    ''' </summary>
    Friend Function MbaHideBl(ByVal Pl() As Double, ByVal Section() As Double, ByVal Ext() As Double, ByVal Thick As Double) As Integer()
        Dim nv As Integer = Pl.Length \ 2
        Dim Flags(Math.Max(nv - 1, 0)) As Integer
        Dim Tol As Double = Math.Max(Math.Abs(Thick) / 1000, 0.000001)

        ' Outline of the cross-section: the section line forwards, then the offset backwards.
        Dim ns As Integer = Section.Length \ 2
        Dim ne As Integer = Ext.Length \ 2
        Dim Px(ns + ne - 1) As Double
        Dim Py(ns + ne - 1) As Double
        For i As Integer = 0 To ns - 1
            Px(i) = Section(i * 2)
            Py(i) = Section(i * 2 + 1)
        Next
        For i As Integer = 0 To ne - 1
            Px(ns + i) = Ext((ne - 1 - i) * 2)
            Py(ns + i) = Ext((ne - 1 - i) * 2 + 1)
        Next
        Dim np As Integer = ns + ne

        For v As Integer = 0 To nv - 1
            Dim x As Double = Pl(v * 2)
            Dim y As Double = Pl(v * 2 + 1)

            ' Crossings of the horizontal line through the vertex with the outline. Each edge
            ' counts with its lower end only, so the crossings pair up into material intervals.
            Dim Cross As New List(Of Double)
            For i As Integer = 0 To np - 1
                Dim j As Integer = (i + 1) Mod np
                Dim ya As Double = Py(i), yb As Double = Py(j)
                If (ya <= y And yb > y) Or (yb <= y And ya > y) Then
                    Cross.Add(Px(i) + (y - ya) * (Px(j) - Px(i)) / (yb - ya))
                End If
            Next
            Cross.Sort()

            Dim Hidden As Boolean = False
            For k As Integer = 0 To Cross.Count - 2 Step 2
                Dim x0 As Double = Cross(k)
                Dim x1 As Double = Cross(k + 1)
                ' Material that starts in front of the vertex hides its line.
                If x1 - x0 > Tol And x0 < x - Tol Then
                    Hidden = True
                    Exit For
                End If
            Next
            Flags(v) = If(Hidden, 0, 1)
        Next

        Return Flags
    End Function

End Module
