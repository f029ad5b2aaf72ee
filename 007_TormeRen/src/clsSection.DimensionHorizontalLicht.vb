' Builds rotated linear dimensions for a section view in BricsCAD model space, puts them on layer
' BemLayer and appends them to the group AcGrpSection. X positions and widths are read as strings
' from Profil1, Profil2, bData and each entry of ObjDimList. Before each string is parsed, "." is
' replaced with the current culture's decimal separator. PX9 and PX2 mark the two ends of the
' overall span, PX10 places the overall dimension line and PX21 places the line shared by the
' inner dimensions. All points are computed in UCS and, unless bksw is set, translated to world
' before use. Which inner dimensions are drawn depends on whether ObjDimList holds exactly two
' entries or more than two.
Imports Teigha.BoundaryRepresentation
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.GraphicsSystem
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.LayerManagement
Imports System.Math
Imports Teigha.Ui
Imports Teigha.Windows
Imports BricscadApp
Imports BricscadDb

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Works mostly from class fields: Pa4, Pa5, Profil1, Profil2, ObjDimList, SLDirections,
    ''' CentreAlign, sect, bksw, BKSWinkel, myDoc and AcGrpSection. Of the parameters it reads only
    ''' bData(2), bData(13), Px(1), bL and BemLayer. A parse error outside the Try block propagates
    ''' to the caller.
    ''' </summary>
    Private Sub DimensionHorizontal_Licht(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        Dim SachenList As AcadEntity()
        Dim SachenListe As System.Collections.ArrayList

        Dim DimensiongZ2 As AcadDimension = Nothing
        Dim DimensiongZ1 As AcadDimension = Nothing
        Dim DimensiongZ3 As AcadDimension = Nothing
        Dim Ansichtsbreiteuz3 As AcadDimension = Nothing
        Dim DimensiongZ4 As AcadDimension = Nothing
        Dim DimensiongZ5 As AcadDimension = Nothing

        Dim BreiteUS, BreiteLS As Double
        Dim BreiteUsOderLs As Boolean

        Dim Text14 As String
        Dim PlotWert2 As Double
        Dim Text34 As String
        Dim TextBalken As String

        Dim VisSpan1 As Double

        Dim ListDimension As System.Collections.ArrayList

        Dim PX9(2), PX22(2), PX23(2), PX2(2), PX16(2), PX17(2), PX10(2), PX12(2), PX14(2), PX21(2) As Double

        Dim i1 As Integer
        Dim x3, x4 As Double

        ' SachenListe collects each dimension as it is created. It is copied into the typed array
        ' SachenList at the end, because AppendItems takes an array.
        ReDim SachenList(0)
        SachenListe = New System.Collections.ArrayList

        Text14 = Pa4(0)
        Text34 = Pa5(0)

        TextBalken = Profil1(7)

        x3 = 0
        x4 = 0

        ListDimension = ObjDimList

        ' An empty Pa4(0) or Pa5(0) leaves x3 or x4 at 0, which makes BemPlotWert 0 as well.
        If Text14 <> "" Then x3 = Convert.ToDouble(Text14)
        If Text34 <> "" Then x4 = Convert.ToDouble(Text34)


        Dim BemPlotWert As Double

        BemPlotWert = 0
        ' BemPlotWert is half of x4 when Profil1(7) is "1", otherwise half of x3. For example,
        ' Pa5(0) "300" with TextBalken "1" gives 150. It pushes the overall dimension line further
        ' from Px(1).
        If TextBalken = "1" Then
            BemPlotWert = x4 / 2
        Else
            BemPlotWert = x3 / 2
        End If


        ' When Profil1(10) is in 230..310, BreiteUS is Profil1(13) taken alone. If Profil1(10) is
        ' in neither range, BreiteUS stays 0.
        If Convert.ToDouble(Profil1(10)) >= 230 And Convert.ToDouble(Profil1(10)) <= 310 Then
            BreiteUS = Convert.ToDouble(Replace(Profil1(13), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            BreiteUS = Math.Round(BreiteUS, 4)
        End If


        ' When Profil1(10) is in 50..130, BreiteUS is Profil1(13) minus Profil1(2), each rounded
        ' to four places. For example, 1000 and 240 give 760.
        If Convert.ToDouble(Profil1(10)) >= 50 And Convert.ToDouble(Profil1(10)) <= 130 Then
            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = Profil1(13)
            K1 = Replace(K1, ".", D1)
            Dim W1 As Double = Convert.ToDouble(K1)

            Dim K2 As String = Profil1(2)
            K2 = Replace(K2, ".", D1)
            Dim W2 As Double = Convert.ToDouble(K2)
            W1 = Math.Round(W1, 4)
            W2 = Math.Round(W2, 4)
            BreiteUS = W1 - W2

        End If

        ' Profil2 mirrors Profil1 with the cases swapped. In 50..130 BreiteLS is Profil2(13) alone
        ' and the flag is True. In 230..310 it is Profil2(13) plus Profil2(2) and the flag is
        ' False. Outside both ranges BreiteLS is 0 and the flag stays False.
        If Convert.ToDouble(Profil2(10)) >= 50 And Convert.ToDouble(Profil2(10)) <= 130 Then
            BreiteLS = Convert.ToDouble(Replace(Profil2(13), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            BreiteLS = Math.Round(BreiteLS, 4)
            BreiteUsOderLs = True
        End If
        If Convert.ToDouble(Profil2(10)) >= 230 And Convert.ToDouble(Profil2(10)) <= 310 Then
            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = Profil2(13)
            K1 = Replace(K1, ".", D1)


            Dim W1 As Double = Convert.ToDouble(K1)

            Dim K2 As String = Profil2(2)
            K2 = Replace(K2, ".", D1)
            Dim W2 As Double = Convert.ToDouble(K2)
            W1 = Math.Round(W1, 4)
            W2 = Math.Round(W2, 4)
            BreiteLS = W1 + W2
            BreiteUsOderLs = False
        End If


        ' VisSpan1 is the length of the overall dimension. For example, BreiteLS 5000 minus
        ' BreiteUS 760 gives 4240, so PX2 lies 4240 units left of PX9.
        VisSpan1 = BreiteLS - BreiteUS

        ' PlotWert2 is drawing units per plotted unit. When ACADVER is above 17.0 as a
        ' number it is the reciprocal of CANNOSCALEVALUE, otherwise DIMSCALE. With CANNOSCALEVALUE
        ' 0.02 it is 50, so the 42-unit offset below becomes 2100 drawing units.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            PlotWert2 = 1 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            PlotWert2 = 1 * myDoc.GetVariable("DIMSCALE")
        End If

        ' PX9's X comes from bData(13) when the flag is True, otherwise from Profil2(13) plus
        ' bData(2). Both PX9 and PX2 take their Y from Px(1), rounded to four places.
        If BreiteUsOderLs = True Then

            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = bData(13)
            K1 = Replace(K1, ".", D1)

            Dim W1 As Double = Convert.ToDouble(K1)

            PX9(0) = W1
            PX9(1) = Px(1)
            PX9(2) = 0

            PX9(1) = Math.Round(PX9(1), 4)

            ' Continuing the example, 5000 - 4240 puts PX2 at X 760.
            PX2(0) = W1 - VisSpan1
            PX2(1) = Px(1)
            PX2(2) = 0

            PX2(1) = Math.Round(PX2(1), 4)


        Else

            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = Profil2(13)
            K1 = Replace(K1, ".", D1)

            Dim W1 As Double = Convert.ToDouble(K1)

            Dim K2 As String = bData(2)
            K2 = Replace(K2, ".", D1)
            Dim W2 As Double = Convert.ToDouble(K2)
            W1 = Math.Round(W1, 4)
            W2 = Math.Round(W2, 4)
            PX9(0) = W1 + W2
            PX9(1) = Px(1)
            PX9(2) = 0

            PX9(1) = Math.Round(PX9(1), 4)

            ' Here PX2 is measured back from the already summed PX9 X rather than from W1.
            PX2(0) = PX9(0) - VisSpan1
            PX2(1) = Px(1)
            PX2(2) = 0

            PX2(1) = Math.Round(PX2(1), 4)
        End If

        ' When SLDirections is True the dimension lines go below Px(1); otherwise they go above
        ' it. PX10 sits 42 plotted units away, or 1.5 times that when sect is set, plus
        ' BemPlotWert. PX21 sits 7 plotted units back toward Px(1).
        If SLDirections = True Then

            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = bData(13)
            K1 = Replace(K1, ".", D1)

            Dim W1 As Double = Convert.ToDouble(K1)
            W1 = Math.Round(W1, 4)
            ' With CentreAlign False, the extra BemPlotWert offset is dropped, so only the plotted
            ' distance remains.
            If CentreAlign = False Then BemPlotWert = 0

            PX10(0) = W1

            If sect = False Then
                PX10(1) = Px(1) - 42 * PlotWert2 - BemPlotWert
            Else
                PX10(1) = Px(1) - 42 * (PlotWert2 * 1.5) - BemPlotWert
            End If
            PX10(2) = 0

            PX10(0) = Math.Round(PX10(0), 4)
            PX10(1) = Math.Round(PX10(1), 4)

            PX21(0) = PX10(0)

            If sect = False Then
                ' With PlotWert2 50, sect False and Px(1) 1000, PX10 is at Y -1100 and PX21 is at
                ' -1100 + 350 = -750.
                PX21(1) = PX10(1) + 7 * PlotWert2
            Else
                PX21(1) = PX10(1) + 7 * (PlotWert2 * 1.5)
            End If

            PX21(2) = PX10(2)
            ' PX21 is converted to world here, once, because every inner dimension below reuses it
            ' as its line location. PX10 is converted later, in the Try block.
            If bksw = False Then
                PX21 = myDoc.Utility.TranslateCoordinates(PX21, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                PX21(0) = Math.Round(PX21(0), 4)
                PX21(1) = Math.Round(PX21(1), 4)
            End If

        Else

            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = bData(13)
            K1 = Replace(K1, ".", D1)

            Dim W1 As Double = Convert.ToDouble(K1)

            If CentreAlign = False Then BemPlotWert = 0

            PX10(0) = W1

            ' Mirror of the branch above: the offsets are added, placing PX10 above Px(1), and
            ' PX21 is moved back down toward it.
            If sect = False Then
                PX10(1) = Px(1) + 42 * PlotWert2 + BemPlotWert
            Else
                PX10(1) = Px(1) + 42 * (PlotWert2 * 1.5) + BemPlotWert
            End If

            PX10(2) = 0

            PX21(0) = PX10(0)

            If sect = False Then
                PX21(1) = PX10(1) - 7 * PlotWert2
            Else
                PX21(1) = PX10(1) - 7 * (PlotWert2 * 1.5)
            End If

            PX21(2) = PX10(2)
            If bksw = False Then
                PX21 = myDoc.Utility.TranslateCoordinates(PX21, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                PX21(0) = Math.Round(PX21(0), 4)
                PX21(1) = Math.Round(PX21(1), 4)
            End If
        End If

        ' PX12 lies Profil1(2) to the right of PX2 and PX14 lies Profil2(2) to the left of PX9.
        ' Both ranges of Profil1(10) give the same points. Outside both ranges the points remain
        ' at 0. They are used only when ObjDimList has exactly two entries.
        If Profil1(10) >= 230 And Profil1(10) <= 310 Then

            Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim K1 As String = Profil1(2)
            K1 = Replace(K1, ".", D1)

            Dim W1 As Double = Convert.ToDouble(K1)

            Dim K2 As String = Profil2(2)
            K2 = Replace(K2, ".", D1)
            Dim W2 As Double = Convert.ToDouble(K2)
            W1 = Math.Round(W1, 4)
            W2 = Math.Round(W2, 4)
            PX12(0) = PX2(0) + W1
            PX12(1) = PX2(1)
            PX12(2) = PX2(2)


            PX14(0) = PX9(0) - W2
            PX14(1) = PX9(1)
            PX14(2) = PX9(2)

        Else

            If Profil1(10) >= 50 And Profil1(10) <= 130 Then

                Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                Dim K1 As String = Profil1(2)
                K1 = Replace(K1, ".", D1)

                Dim W1 As Double = Convert.ToDouble(K1)

                Dim K2 As String = Profil2(2)
                K2 = Replace(K2, ".", D1)
                Dim W2 As Double = Convert.ToDouble(K2)
                W1 = Math.Round(W1, 4)
                W2 = Math.Round(W2, 4)
                PX12(0) = PX2(0) + W1
                PX12(1) = PX2(1)
                PX12(2) = PX2(2)


                PX14(0) = PX9(0) - W2
                PX14(1) = PX9(1)
                PX14(2) = PX9(2)
                PX14(1) = Math.Round(PX14(1), 4)
            End If
        End If


        Dim ix1, ix2 As Integer


        ' Runs only when ObjDimList holds more than two entries. Each entry gets one dimension
        ' from its (13) X to a point offset by its (2) width. Entries whose (10) lies in 50..130
        ' measure leftward, others rightward. For example, (13) 2000 and (2) 240 give 2000 to
        ' 1760, or 2000 to 2240.
        For ix2 = 0 To ListDimension.Count - 1
            If ListDimension.Count > 2 Then
                If Convert.ToDouble(ListDimension(ix2)(10)) >= 50 And Convert.ToDouble(ListDimension(ix2)(10)) <= 130 Then

                    Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                    Dim K1 As String = ListDimension(ix2)(13)
                    K1 = Replace(K1, ".", D1)

                    Dim W1 As Double = Convert.ToDouble(K1)

                    Dim K2 As String = ListDimension(ix2)(2)
                    K2 = Replace(K2, ".", D1)
                    Dim W2 As Double = Convert.ToDouble(K2)
                    W1 = Math.Round(W1, 4)
                    W2 = Math.Round(W2, 4)
                    PX22(0) = W1
                    PX22(1) = PX9(1)
                    PX22(2) = PX9(2)
                    PX23(0) = PX22(0) - W2
                    PX23(1) = PX2(1)
                    PX23(2) = PX2(2)


                    ' PX22 and PX23 are rebuilt in UCS on each pass before translation, so no
                    ' point is converted twice.
                    If bksw = False Then
                        PX22 = myDoc.Utility.TranslateCoordinates(PX22, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        PX23 = myDoc.Utility.TranslateCoordinates(PX23, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                        PX22(0) = Math.Round(PX22(0), 4)
                        PX22(1) = Math.Round(PX22(1), 4)
                        PX23(0) = Math.Round(PX23(0), 4)
                        PX23(1) = Math.Round(PX23(1), 4)
                    End If

                    ' AddDimRotated takes the two measured points, the dimension line location
                    ' PX21 and the rotation, which is BKSWinkel passed through Trigo.DegToRad. The
                    ' layer is set before Update so the entity redraws on BemLayer.
                    DimensiongZ4 = CType(myDoc.ModelSpace.AddDimRotated(PX22, PX23, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                    DimensiongZ4.Layer = BemLayer

                    DimensiongZ4.Update()


                    SachenListe.Add(DimensiongZ4)
                Else
                    Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                    Dim K1 As String = ListDimension(ix2)(13)
                    K1 = Replace(K1, ".", D1)

                    Dim W1 As Double = Convert.ToDouble(K1)

                    Dim K2 As String = ListDimension(ix2)(2)
                    K2 = Replace(K2, ".", D1)
                    Dim W2 As Double = Convert.ToDouble(K2)


                    ' In this branch neither value is rounded, unlike the branch above.
                    PX22(0) = W1
                    PX22(1) = PX9(1)
                    PX22(2) = PX9(2)
                    PX23(0) = PX22(0) + W2
                    PX23(1) = PX2(1)
                    PX23(2) = PX2(2)

                    If bksw = False Then
                        PX22 = myDoc.Utility.TranslateCoordinates(PX22, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        PX23 = myDoc.Utility.TranslateCoordinates(PX23, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                        PX22(0) = Math.Round(PX22(0), 4)
                        PX22(1) = Math.Round(PX22(1), 4)
                        PX23(0) = Math.Round(PX23(0), 4)
                        PX23(1) = Math.Round(PX23(1), 4)
                    End If

                    DimensiongZ4 = CType(myDoc.ModelSpace.AddDimRotated(PX22, PX23, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                    DimensiongZ4.Layer = BemLayer

                    DimensiongZ4.Update()


                    SachenListe.Add(DimensiongZ4)
                End If
            End If
        Next




        ' After the loop, ix2 equals ListDimension.Count, so this block runs only with more than
        ' two entries. Each adjacent pair (ix1, ix1 + 1) gets a dimension spanning the gap between
        ' them, on PX21's line.
        If ix2 > 2 Then

            For ix1 = 0 To ListDimension.Count - 2
                ' When both entries of the pair have (10) in 50..130, the gap runs from the next
                ' entry's (13) minus (2) to the current entry's (13).
                If Convert.ToDouble(ListDimension(ix1)(10)) >= 50 And Convert.ToDouble(ListDimension(ix1)(10)) <= 130 Then


                    If Convert.ToDouble(ListDimension(ix1 + 1)(10)) >= 50 And Convert.ToDouble(ListDimension(ix1 + 1)(10)) <= 130 Then

                        Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                        Dim K1 As String = ListDimension(ix1 + 1)(13)
                        K1 = Replace(K1, ".", D1)

                        Dim W1 As Double = Convert.ToDouble(K1)

                        Dim K2 As String = ListDimension(ix1 + 1)(2)
                        K2 = Replace(K2, ".", D1)
                        Dim W2 As Double = Convert.ToDouble(K2)

                        Dim K3 As String = ListDimension(ix1)(13)
                        K3 = Replace(K3, ".", D1)
                        Dim W3 As Double = Convert.ToDouble(K3)
                        W1 = Math.Round(W1, 4)
                        W2 = Math.Round(W2, 4)
                        W3 = Math.Round(W3, 4)
                        PX16(0) = W1 - W2
                        PX16(1) = PX9(1)
                        PX16(2) = PX9(2)

                        PX17(0) = W3
                        PX17(1) = PX9(1)
                        PX17(2) = PX9(2)


                        If bksw = False Then
                            PX16 = myDoc.Utility.TranslateCoordinates(PX16, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX17 = myDoc.Utility.TranslateCoordinates(PX17, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX16(0) = Math.Round(PX16(0), 4)
                            PX16(1) = Math.Round(PX16(1), 4)
                            PX17(0) = Math.Round(PX17(0), 4)
                            PX17(1) = Math.Round(PX17(1), 4)

                        End If

                        DimensiongZ5 = CType(myDoc.ModelSpace.AddDimRotated(PX16, PX17, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                        DimensiongZ5.Layer = BemLayer

                        DimensiongZ5.Update()


                        SachenListe.Add(DimensiongZ5)
                    Else
                        ' When only the current entry is in 50..130, both ends come straight from
                        ' column bL - 1 of each entry. These strings are parsed without the
                        ' separator replacement.
                        PX16(0) = Convert.ToDouble(ListDimension(ix1 + 1)(bL - 1))
                        PX16(1) = PX9(1)
                        PX16(2) = PX9(2)
                        PX17(0) = Convert.ToDouble(ListDimension(ix1)(bL - 1))
                        PX17(1) = PX9(1)
                        PX17(2) = PX9(2)

                        If bksw = False Then
                            PX16 = myDoc.Utility.TranslateCoordinates(PX16, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX17 = myDoc.Utility.TranslateCoordinates(PX17, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                            PX16(0) = Math.Round(PX16(0), 4)
                            PX16(1) = Math.Round(PX16(1), 4)
                            PX17(0) = Math.Round(PX17(0), 4)
                            PX17(1) = Math.Round(PX17(1), 4)
                        End If

                        DimensiongZ5 = CType(myDoc.ModelSpace.AddDimRotated(PX16, PX17, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                        DimensiongZ5.Layer = BemLayer

                        DimensiongZ5.Update()


                        SachenListe.Add(DimensiongZ5)
                    End If
                Else
                    ' When the current entry is outside 50..130 and the next entry's (10) is
                    ' within 40 of it, the gap runs from the next entry's (13) to the current
                    ' entry's (13) plus (2).
                    If Convert.ToDouble(ListDimension(ix1 + 1)(10)) >= Convert.ToDouble(ListDimension(ix1)(10) - 40) And Convert.ToDouble(ListDimension(ix1 + 1)(10)) <= Convert.ToDouble(ListDimension(ix1)(10) + 40) Then

                        Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                        Dim K1 As String = ListDimension(ix1 + 1)(13)
                        K1 = Replace(K1, ".", D1)

                        Dim W1 As Double = Convert.ToDouble(K1)

                        Dim K2 As String = ListDimension(ix1)(13)
                        K2 = Replace(K2, ".", D1)
                        Dim W2 As Double = Convert.ToDouble(K2)

                        Dim K3 As String = ListDimension(ix1)(2)
                        K3 = Replace(K3, ".", D1)
                        Dim W3 As Double = Convert.ToDouble(K3)

                        PX16(0) = W1
                        PX16(1) = PX9(1)
                        PX16(2) = PX9(2)

                        PX17(0) = W2 + W3
                        PX17(1) = PX9(1)
                        PX17(2) = PX9(2)

                        If bksw = False Then
                            PX16 = myDoc.Utility.TranslateCoordinates(PX16, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX17 = myDoc.Utility.TranslateCoordinates(PX17, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX16(0) = Math.Round(PX16(0), 4)
                            PX16(1) = Math.Round(PX16(1), 4)
                            PX17(0) = Math.Round(PX17(0), 4)
                            PX17(1) = Math.Round(PX17(1), 4)
                        End If
                        DimensiongZ5 = CType(myDoc.ModelSpace.AddDimRotated(PX16, PX17, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                        DimensiongZ5.Layer = BemLayer

                        DimensiongZ5.Update()


                        SachenListe.Add(DimensiongZ5)
                    Else


                        Dim D1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                        ' Otherwise both widths apply. For example, a current entry with (13) 1000
                        ' and (2) 240, and a next entry with (13) 3000 and (2) 240, give 2760 to
                        ' 1240, a gap of 1520.
                        Dim K1 As String = ListDimension(ix1 + 1)(13)
                        K1 = Replace(K1, ".", D1)
                        Dim X4a As Double = Convert.ToDouble(K1)

                        Dim K2 As String = ListDimension(ix1)(13)
                        K2 = Replace(K2, ".", D1)
                        Dim X5 As Double = Convert.ToDouble(K2)

                        Dim K3 As String = ListDimension(ix1)(2)
                        K3 = Replace(K3, ".", D1)
                        Dim X6 As Double = Convert.ToDouble(K3)

                        Dim K4 As String = ListDimension(ix1 + 1)(2)
                        K4 = Replace(K4, ".", D1)
                        Dim X7 As Double = Convert.ToDouble(K4)


                        PX16(0) = X4a - X7
                        PX16(1) = PX9(1)
                        PX16(2) = PX9(2)

                        PX17(0) = X5 + X6
                        PX17(1) = PX9(1)
                        PX17(2) = PX9(2)

                        If bksw = False Then
                            PX16 = myDoc.Utility.TranslateCoordinates(PX16, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX17 = myDoc.Utility.TranslateCoordinates(PX17, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                            PX16(0) = Math.Round(PX16(0), 4)
                            PX16(1) = Math.Round(PX16(1), 4)
                            PX17(0) = Math.Round(PX17(0), 4)
                            PX17(1) = Math.Round(PX17(1), 4)
                        End If
                        DimensiongZ5 = CType(myDoc.ModelSpace.AddDimRotated(PX16, PX17, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                        DimensiongZ5.Layer = BemLayer

                        DimensiongZ5.Update()


                        SachenListe.Add(DimensiongZ5)
                    End If
                End If
            Next
        End If


        ' The Try covers only the final translation and the overall dimensions. An error is shown
        ' in a system-modal message box, and whatever was collected is still appended to the group
        ' afterwards.
        Try
            ' PX9 and PX2 are still in UCS up to this point, because the inner dimensions above
            ' copied their Y values from them. They are converted only now.
            If bksw = False Then
                PX9 = myDoc.Utility.TranslateCoordinates(PX9, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                PX2 = myDoc.Utility.TranslateCoordinates(PX2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                PX10 = myDoc.Utility.TranslateCoordinates(PX10, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                PX12 = myDoc.Utility.TranslateCoordinates(PX12, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
                PX14 = myDoc.Utility.TranslateCoordinates(PX14, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)

                PX9(0) = Math.Round(PX9(0), 4)
                PX9(1) = Math.Round(PX9(1), 4)
                PX2(0) = Math.Round(PX2(0), 4)
                PX2(1) = Math.Round(PX2(1), 4)
                PX10(0) = Math.Round(PX10(0), 4)
                PX10(1) = Math.Round(PX10(1), 4)
                PX12(0) = Math.Round(PX12(0), 4)
                PX12(1) = Math.Round(PX12(1), 4)
                PX14(0) = Math.Round(PX14(0), 4)
                PX14(1) = Math.Round(PX14(1), 4)
            End If

            ' The overall dimension measures PX9 to PX2, with its line at PX10.
            DimensiongZ2 = CType(myDoc.ModelSpace.AddDimRotated(PX9, PX2, PX10, Trigo.DegToRad(BKSWinkel)), AcadDimension)


            DimensiongZ2.Layer = BemLayer

            DimensiongZ2.Update()


            SachenListe.Add(DimensiongZ2)
            ' Only with exactly two entries are three more dimensions drawn on PX21's line: PX14
            ' to PX12, PX9 to PX14, and PX12 to PX2. With fewer entries, only the overall
            ' dimension appears.
            If ListDimension.Count = 2 Then

                Ansichtsbreiteuz3 = CType(myDoc.ModelSpace.AddDimRotated(PX14, PX12, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                Ansichtsbreiteuz3.Layer = BemLayer

                Ansichtsbreiteuz3.Update()


                SachenListe.Add(Ansichtsbreiteuz3)

                DimensiongZ1 = CType(myDoc.ModelSpace.AddDimRotated(PX9, PX14, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                DimensiongZ1.Layer = BemLayer

                DimensiongZ1.Update()


                SachenListe.Add(DimensiongZ1)

                DimensiongZ3 = CType(myDoc.ModelSpace.AddDimRotated(PX12, PX2, PX21, Trigo.DegToRad(BKSWinkel)), AcadDimension)

                DimensiongZ3.Layer = BemLayer

                DimensiongZ3.Update()


                SachenListe.Add(DimensiongZ3)


            End If


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try

        ' ReDim to Count - 1 gives an empty array when nothing was collected.
        ReDim SachenList(SachenListe.Count - 1)
        For i1 = 0 To SachenListe.Count - 1
            SachenList(i1) = SachenListe(i1)
        Next

        ' AcGrpSection.AppendItems adds every collected dimension to the section group, and Update
        ' refreshes the group.
        AcGrpSection.AppendItems(SachenList)
        AcGrpSection.Update()

        ' BKSWinkel is written back after being passed through Trigo.DegToRad. This changes the
        ' shared field that every AddDimRotated call above read.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

End Class
