' Builds a horizontal chain of rotated linear dimensions for a section in model space and appends
' them to the AcGrpSection group. The method first derives reference X values from Profil1,
' Profil2 and bData rows. In those rows column 13 gives a position, half of column 2 shifts it to
' a left or right edge, and the range of column 10 decides which edge. It then picks the start
' point pA1 and its partner dPA1 from the alignment flags, and sets two dimension-line heights
' offset from Px(1) by a scale read from the drawing. Next it walks ObjDimList to dimension
' neighbouring entries, adds end dimensions whose form depends on whether the code in
' m_str_Parameters(0, 8) is in a fixed list, and finishes with the overall dimension. Points are
' computed in UCS and, unless bksw is set, translated to world before they are passed to
' AddDimRotated; each created dimension goes onto BemLayer and into allObj for grouping.
Imports GcadVbaLib

Partial Public Class clsSection
    Inherits UserControl
    ''' <summary>
    ''' Of Px only Px(1) is read; it is the base Y for every point. bL selects column bL-1 of the
    ''' bData and ObjDimList rows, and BemLayer is the layer given to each new dimension. The method
    ''' also reads shared state: Profil1, Profil2, Pa4, Pa5, ObjDimList, m_str_Parameters, the
    ''' alignment and direction flags, BlkIns, BlkIns2, bksw, sect and BKSWinkel. ObjDimList must
    ''' hold at least one entry, because the path used with fewer than two entries indexes entry 0
    ''' outside any Try.
    ''' </summary>
    Private Sub DimensionHorizontal_Achse(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)

        Dim dim1 As GcadVbaLib.GcadDimension = Nothing
        Dim dim2 As GcadVbaLib.GcadDimension = Nothing
        Dim dim5 As GcadVbaLib.GcadDimension = Nothing
        Dim dim6 As GcadVbaLib.GcadDimension = Nothing
        Dim dim10 As GcadVbaLib.GcadDimension = Nothing
        Dim dim11 As GcadVbaLib.GcadDimension = Nothing
        ' These four doubles are scratch values for parsing row columns and are reused throughout.
        ' Every block that uses them loads them first, so no value carries meaning from one block
        ' into the next.
        Dim v1Xunten As Double
        Dim v1Xoben As Double
        Dim v2Xunten As Double
        Dim v2Xoben As Double
        ' Set only when Profil2 column 10 lies in 50–130. It then takes precedence over
        ' BottomAlign and CentreAlign when the start point pA1 is chosen.
        Dim v2Dim1tested As Boolean
        ' Records that pL1A has already been translated to world in the end-dimension block, so
        ' the final block does not translate it a second time.
        Dim pL1AWorld As Boolean
        ' The X distance between the two reference points. dPA1 is always placed B1 to the left of
        ' pA1, so the overall dimension dim6 measures B1 whenever both points come from one
        ' branch.
        Dim B1 As Double

        Dim grp2() As GcadVbaLib.GcadEntity
        Dim allObj As ArrayList

        Dim ActDim As Integer
        ' pA1 starts the overall dimension and dPA1 ends it. pA1_1 and dPA2 are the outer points
        ' of the two end dimensions drawn in block-chain mode.
        Dim pA1(2) As Double
        Dim pA1_1(2) As Double
        Dim dPA1(2) As Double
        Dim dPA2(2) As Double

        Dim DimTxtPos(2) As Double
        ' pEMA is the dimension-line location shared by the chain and end dimensions, and
        ' DimTxtPos is the line location of the overall dimension. pL1A and pBMA are inner anchor
        ' points, and pL1E/pB1E are reused for each neighbouring pair in the loops.
        Dim pBMA(2) As Double
        Dim pEMA(2) As Double
        Dim pL1A(2) As Double
        Dim pL1E(2) As Double
        Dim pB1E(2) As Double
        Dim DimLay As String
        Dim BlkName As String

        Dim HDObj As Double
        Dim AutoScale As Double
        ' When ACADVER parses above 17.0, the scale is the reciprocal of the annotation scale
        ' CANNOSCALEVALUE; otherwise it is DIMSCALE. For example, CANNOSCALEVALUE 0.02 gives
        ' AutoScale 50, so the 42-unit text offset below becomes 2100 drawing units.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then AutoScale = 1 / myDoc.GetVariable("CANNOSCALEVALUE") Else AutoScale = 1 * myDoc.GetVariable("DIMSCALE")

        ' relevante Dimensions eintragen
        ReDim grp2(0)
        ' Collects every dimension created below, so that all of them can be appended to the group
        ' in one call at the end.
        allObj = New ArrayList

        ' Pa4(0) and Pa5(0) give the block width and height, and Profil1(7) chooses which one sets
        ' the half-offset dist2.
        Dim PaO1 As String = Pa4(0)
        Dim PaU1 As String = Pa5(0)
        Dim Rota1 As String = Profil1(7)

        Dim WidthBlk As Double = 0
        Dim HeightBlk As Double = 0


        ' A blank string leaves the size at 0, so dist2 and the CentreAlign Y offsets then add
        ' nothing.
        If PaO1 <> "" Then WidthBlk = Convert.ToDouble(PaO1)
        If PaU1 <> "" Then HeightBlk = Convert.ToDouble(PaU1)

        Dim dist2 As Double = 0
        ' Half the height when Profil1(7) is "1", otherwise half the width. For example, width 400
        ' and height 600 with Rota1 "1" give dist2 300.
        If Rota1 = "1" Then
            dist2 = HeightBlk / 2
        Else
            dist2 = WidthBlk / 2
        End If

        ' In 230–310, HDObj is column 13 taken as it stands through implicit conversion, without
        ' the separator replacement used elsewhere. If column 10 falls in neither range, HDObj
        ' stays 0.
        If Convert.ToDouble(Profil1(10)) >= 230 And Convert.ToDouble(Profil1(10)) <= 310 Then HDObj = Profil1(13)
        ' In 50–130, HDObj is column 13 minus column 2. For example, position 1000 and value 200
        ' give HDObj 800.
        If Convert.ToDouble(Profil1(10)) >= 50 And Convert.ToDouble(Profil1(10)) <= 130 Then

            ' Referenzpunkt 2 ermitteln
            Dim dec1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim sPX As String
            Dim dimX As String
            Dim dimY As String
            sPX = Profil1(13)
            sPX = Replace(sPX, ".", dec1)
            v1Xunten = Convert.ToDouble(sPX)
            dimX = Profil1(2)
            dimX = Replace(dimX, ".", dec1)
            v1Xoben = Convert.ToDouble(dimX)

            ' Rounding to four decimals here and after each later computation keeps the points
            ' free of floating-point noise before they are compared or passed to the CAD API.
            v1Xunten = Math.Round(v1Xunten, 4)
            v1Xoben = Math.Round(v1Xoben, 4)

            HDObj = v1Xunten - v1Xoben

        End If

        ' In 50–130, the second reference is column 13 of Profil2 as it stands. The flag set here
        ' routes the start point through the first branch below.
        If Convert.ToDouble(Profil2(10)) >= 50 And Convert.ToDouble(Profil2(10)) <= 130 Then

            v2Xunten = Profil2(13)
            v2Dim1tested = True
        End If

        ' In 230–310, the second reference is column 13 plus column 2. For example, 3000 and 200
        ' give v2Xunten 3200. This range is disjoint from 50–130, so at most one of the two blocks
        ' runs.
        If Convert.ToDouble(Profil2(10)) >= 230 And Convert.ToDouble(Profil2(10)) <= 310 Then


            ' Referenzpunkt 2 ermitteln
            Dim dec2 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim PX2 As String
            Dim dimX2 As String
            Dim dimY2 As String
            PX2 = Profil2(13)
            PX2 = Replace(PX2, ".", dec2)
            v1Xunten = Convert.ToDouble(PX2)
            dimX2 = Profil2(2)
            dimX2 = Replace(dimX2, ".", dec2)
            v1Xoben = Convert.ToDouble(dimX2)

            v1Xunten = Math.Round(v1Xunten, 4)
            v1Xoben = Math.Round(v1Xoben, 4)

            v2Xunten = v1Xunten + v1Xoben

            v2Dim1tested = False

        End If

        ' With HDObj 800 and v2Xunten 3200, B1 is 2400. If Profil2 column 10 is in neither range,
        ' v2Xunten is 0 and B1 becomes -HDObj.
        B1 = v2Xunten - HDObj

        ' Check ob Blockkette
        DimLay = m_str_Parameters(0, 8)
        Dim istdim As Integer = 0
        ' A blank setting leaves istdim at 0, which is in the list below, so block-chain handling
        ' applies.
        If DimLay <> "" Then
            istdim = Convert.ToInt32(DimLay)
        End If
        ' Membership of istdim in this list selects the pair-loop variant. It also decides whether
        ' pL1A and pBMA come from entries 1 and Count-2 or from entries 0 and Count-1, and whether
        ' the dim1/dim5 end dimensions are drawn.
        Dim array() As Integer = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}
        ' Here pA1(0) is Profil2 column 13, which is exactly v2Xunten. dPA1(0) = pA1(0) - B1
        ' therefore lands on HDObj: with the numbers above, 1000 - 2400 + 2400 gives 800.
        If v2Dim1tested Then
            Dim deci As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim PXO As String
            Dim DimXO As String
            Dim DimYO As String
            PXO = Profil2(13)
            PXO = Replace(PXO, ".", deci)
            v1Xunten = Convert.ToDouble(PXO)
            DimXO = Profil2(2)
            DimXO = Replace(DimXO, ".", deci)
            v1Xoben = Convert.ToDouble(DimXO)

            v1Xunten = Math.Round(v1Xunten, 4)
            v1Xoben = Math.Round(v1Xoben, 4)

            pA1(0) = v1Xunten
            ' The start point sits on the Px(1) line with no block offset. dPA1 gets the same Y,
            ' so the overall dimension is horizontal in UCS.
            pA1(1) = Px(1)
            pA1(2) = 0
            pA1(1) = Math.Round(pA1(1), 4)

            dPA1(0) = pA1(0) - B1
            dPA1(1) = Px(1)
            dPA1(2) = 0
            dPA1(1) = Math.Round(dPA1(1), 4)



        Else
            ' Bottom alignment uses Profil2 column 13 plus column 2, which is v2Xunten when
            ' Profil2 is in 230–310. With 3000 and 200, pA1(0) is 3200 and dPA1(0) is 3200 - 2400
            ' = 800.
            If BottomAlign Then
                Dim dec12 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim PX2 As String
                Dim DimX2 As String
                Dim DimY2 As String
                PX2 = Profil2(13)
                PX2 = Replace(PX2, ".", dec12)
                v1Xunten = Convert.ToDouble(PX2)
                DimX2 = Profil2(2)
                DimX2 = Replace(DimX2, ".", dec12)
                v1Xoben = Convert.ToDouble(DimX2)

                v1Xunten = Math.Round(v1Xunten, 4)
                v1Xoben = Math.Round(v1Xoben, 4)

                pA1(0) = v1Xunten + v1Xoben
                pA1(0) = Math.Round(pA1(0), 4)
                pA1(1) = Px(1)
                pA1(2) = 0
                pA1(1) = Math.Round(pA1(1), 4)

                dPA1(0) = pA1(0) - B1
                dPA1(0) = Math.Round(dPA1(0), 4)

                dPA1(1) = Px(1)
                dPA1(2) = 0
                dPA1(1) = Math.Round(dPA1(1), 4)
            Else
                ' Centre alignment reads bData instead of Profil2. It lowers both start points by
                ' half the block size, picked by the insertion code. If no range or code matches,
                ' pA1 and dPA1 keep their initial zeros.
                If CentreAlign Then

                    ' And binds tighter than Or, so this tests three separate ranges of bData(10).
                    ' None of them overlaps the two ranges tested at the next If, so at most one
                    ' of the two blocks runs.
                    If bData(10) >= 230 And bData(10) <= 310 Or bData(10) >= 320 And bData(10) <= 360 Or bData(10) >= 0 And bData(10) <= 40 Then
                        ' Codes 1–4 subtract half of WidthBlk and codes 5–8 half of HeightBlk. Any
                        ' other BlkIns value leaves pA1 untouched.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then
                            Dim deu As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim PXS As String
                            Dim PXS2 As String
                            Dim DimXS As String
                            Dim DimYS As String
                            ' The X position comes from column bL-1 of bData here, while the 5–8
                            ' branch below reads column 13.
                            PXS = bData(bL - 1)
                            PXS = Replace(PXS, ".", deu)
                            v1Xunten = Convert.ToDouble(PXS)
                            PXS2 = bData(2)
                            PXS2 = Replace(PXS2, ".", deu)
                            v1Xoben = Convert.ToDouble(PXS2)

                            v1Xunten = Math.Round(v1Xunten, 4)
                            v1Xoben = Math.Round(v1Xoben, 4)

                            pA1(0) = v1Xunten + v1Xoben
                            ' For example, Px(1) 500 and WidthBlk 400 put both start points at Y
                            ' 300.
                            pA1(1) = Px(1) - (WidthBlk / 2)
                            pA1(1) = Math.Round(pA1(1), 4)
                            pA1(2) = 0

                            dPA1(0) = pA1(0) - B1
                            dPA1(1) = Px(1) - (WidthBlk / 2)
                            dPA1(1) = Math.Round(dPA1(1), 4)
                            dPA1(2) = 0

                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Then

                            Dim deu2 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim PXS As String
                            Dim PXS2 As String
                            Dim DimXS As String
                            Dim DimYS As String
                            Dim dXS As Double
                            Dim dYS As Double
                            ' These two values are parsed into dXS/dYS, which give pA1(0); the
                            ' rounding of v1Xunten and v1Xoben just below does not feed into that
                            ' sum.
                            PXS = bData(13)
                            PXS = Replace(PXS, ".", deu2)
                            dXS = Convert.ToDouble(PXS)
                            PXS2 = bData(2)
                            PXS2 = Replace(PXS2, ".", deu2)
                            dYS = Convert.ToDouble(PXS2)

                            v1Xunten = Math.Round(v1Xunten, 4)
                            v1Xoben = Math.Round(v1Xoben, 4)

                            pA1(0) = dXS + dYS
                            pA1(1) = Px(1) - (HeightBlk / 2)
                            pA1(2) = 0

                            pA1(1) = Math.Round(pA1(1), 4)

                            dPA1(0) = pA1(0) - B1
                            dPA1(1) = Px(1) - (HeightBlk / 2)
                            dPA1(2) = 0
                            dPA1(1) = Math.Round(dPA1(1), 4)

                        End If

                    End If

                    ' This is the second group of ranges and is driven by BlkIns2 instead of
                    ' BlkIns. The columns are converted directly, without the separator
                    ' replacement, and the Y values are not rounded.
                    If bData(10) >= 50 And bData(10) <= 130 Or bData(10) >= 140 And bData(10) <= 220 Then
                        If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then

                            pA1(0) = Convert.ToDouble(bData(bL - 1)) + Convert.ToDouble(bData(2))
                            pA1(1) = Px(1) - (WidthBlk / 2)
                            pA1(2) = 0

                            dPA1(0) = pA1(0) - B1
                            dPA1(1) = Px(1) - (WidthBlk / 2)
                            dPA1(2) = 0


                        ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            pA1(0) = Convert.ToDouble(bData(bL - 1)) + Convert.ToDouble(bData(2))
                            pA1(1) = Px(1) - (HeightBlk / 2)
                            pA1(2) = 0

                            dPA1(0) = pA1(0) - B1
                            dPA1(1) = Px(1) - (HeightBlk / 2)
                            dPA1(2) = 0


                        End If

                    End If


                End If
            End If


        End If


        ' SLDirections puts the dimension lines below Px(1), with negative offsets; the Else
        ' branch puts them above, with positive offsets. The offsets are 42 scaled units for the
        ' line of the overall dimension and 7 units less for the chain line.
        If SLDirections Then


            ' Only column 13 of bData is parsed here; it becomes the X of both dimension-line
            ' locations.
            Dim deu3 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim PXT As String
            Dim PYT As String
            Dim DimXT As String
            Dim DimYT As String
            PXT = bData(13)
            PXT = Replace(PXT, ".", deu3)

            v1Xunten = Convert.ToDouble(PXT)
            v1Xunten = Math.Round(v1Xunten, 4)

            ' The block half-size dist2 only widens the gap under CentreAlign, because only that
            ' branch moved the start points by half the block.
            If Not CentreAlign Then

                dist2 = 0

            End If

            DimTxtPos(0) = v1Xunten
            If Not sect Then
                ' With Px(1) 500, AutoScale 1, dist2 0 and sect False, this gives 458. With sect
                ' True the scale grows by 1.5, giving 437.
                DimTxtPos(1) = Px(1) - 42 * AutoScale - dist2
                DimTxtPos(1) = Math.Round(DimTxtPos(1), 4)
            Else
                DimTxtPos(1) = Px(1) - 42 * (AutoScale * 1.5) - dist2
                DimTxtPos(1) = Math.Round(DimTxtPos(1), 4)

            End If
            DimTxtPos(2) = 0

            ' pEMA lies 7 scaled units closer to Px(1) than DimTxtPos, at 465 in the example. The
            ' chain and end dimensions use pEMA and dim6 uses DimTxtPos, so the overall dimension
            ' sits outside the chain.
            pEMA(0) = DimTxtPos(0)
            If Not sect Then
                pEMA(1) = DimTxtPos(1) + (7 * AutoScale)
                pEMA(1) = Math.Round(pEMA(1), 4)
            Else
                pEMA(1) = DimTxtPos(1) + (7 * (AutoScale * 1.5))
                pEMA(1) = Math.Round(pEMA(1), 4)

            End If

            pEMA(2) = DimTxtPos(2)

            ' pEMA is translated at once because the loops below pass it directly to
            ' AddDimRotated. DimTxtPos waits until the final block.
            If Not bksw Then

                pEMA = myDoc.Utility.TranslateCoordinates(pEMA, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                pEMA(0) = Math.Round(pEMA(0), 4)
                pEMA(1) = Math.Round(pEMA(1), 4)

            End If
        Else


            ' This mirror branch places the lines above Px(1). Unlike the branch above, it does
            ' not round DimTxtPos or pEMA in UCS.
            Dim deu3 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Dim PXT As String
            Dim PYT As String
            Dim DimXT As String
            Dim DimYT As String
            PXT = bData(13)
            PXT = Replace(PXT, ".", deu3)

            v1Xunten = Convert.ToDouble(PXT)

            If Not CentreAlign Then
                dist2 = 0
            End If
            DimTxtPos(0) = v1Xunten
            If Not sect Then

                ' With Px(1) 500, AutoScale 1, dist2 0 and sect False, this gives 542, and pEMA(1)
                ' below becomes 535.
                DimTxtPos(1) = Px(1) + 42 * AutoScale + dist2


            Else

                DimTxtPos(1) = Px(1) + 42 * (AutoScale * 1.5) + dist2

            End If

            DimTxtPos(2) = 0

            pEMA(0) = DimTxtPos(0)

            If Not sect Then
                pEMA(1) = DimTxtPos(1) - (7 * AutoScale)
            Else
                pEMA(1) = DimTxtPos(1) - (7 * (AutoScale * 1.5))

            End If

            pEMA(2) = DimTxtPos(2)


            ' This translation is identical to the one above. In both branches only X and Y are
            ' rounded after translation.
            If Not bksw Then
                pEMA = myDoc.Utility.TranslateCoordinates(pEMA, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                pEMA(0) = Math.Round(pEMA(0), 4)
                pEMA(1) = Math.Round(pEMA(1), 4)
            End If
        End If

        ' Non-block-chain mode. pL1A is taken from entry 1 and pBMA from entry Count-2. Entries in
        ' 50–130 use their left edge (column 13 minus half of column 2), others their right edge.
        ' Example: 1000 and 200 give 900 or 1100. A single entry draws no end dimension and takes
        ' the branch below, which reads entry 0 only.
        If Not array.Contains(istdim) And ObjDimList.Count >= 2 Then
            If Convert.ToDouble(ObjDimList(1)(10)) >= 50 And Convert.ToDouble(ObjDimList(1)(10)) <= 130 Then

                Dim dec4 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String
                sPX = ObjDimList(1)(13)
                sPX = Replace(sPX, ".", dec4)
                v1Xunten = Convert.ToDouble(sPX)
                dimX = ObjDimList(1)(2)
                dimX = Replace(dimX, ".", dec4)
                v1Xoben = Convert.ToDouble(dimX)

                pL1A(0) = v1Xunten - v1Xoben / 2
                ' pL1A and pBMA copy their Y from dPA1 and pA1. Every start-point branch gives
                ' these two the same Y, so the inner anchors line up with the overall dimension.
                pL1A(1) = dPA1(1)
                pL1A(2) = dPA1(2)


            Else

                Dim dec4 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String
                sPX = ObjDimList(1)(13)
                sPX = Replace(sPX, ".", dec4)
                v1Xunten = Convert.ToDouble(sPX)
                dimX = ObjDimList(1)(2)
                dimX = Replace(dimX, ".", dec4)
                v1Xoben = Convert.ToDouble(dimX)

                pL1A(0) = v1Xunten + v1Xoben / 2
                pL1A(1) = dPA1(1)
                pL1A(2) = dPA1(2)


            End If

            ' Count-2 is the entry before the last one. The last entry itself is used in the other
            ' branch, at Count-1.
            ActDim = ObjDimList.Count - 2
            If Convert.ToDouble(ObjDimList(ActDim)(10)) >= 50 And Convert.ToDouble(ObjDimList(ActDim)(10)) <= 130 Then


                Dim dec5 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String
                sPX = ObjDimList(ActDim)(13)
                sPX = Replace(sPX, ".", dec5)
                v1Xunten = Convert.ToDouble(sPX)
                dimX = ObjDimList(ActDim)(2)
                dimX = Replace(dimX, ".", dec5)
                v1Xoben = Convert.ToDouble(dimX)

                pBMA(0) = v1Xunten - v1Xoben / 2
                pBMA(1) = pA1(1)
                pBMA(2) = pA1(2)

            Else
                Dim dec5 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String
                sPX = ObjDimList(ActDim)(13)
                sPX = Replace(sPX, ".", dec5)
                v1Xunten = Convert.ToDouble(sPX)
                dimX = ObjDimList(ActDim)(2)
                dimX = Replace(dimX, ".", dec5)
                v1Xoben = Convert.ToDouble(dimX)

                pBMA(0) = v1Xunten + v1Xoben / 2
                pBMA(1) = pA1(1)
                pBMA(2) = pA1(2)

            End If
        Else
            ' This path runs in block-chain mode and for a single entry. Both branches compute the
            ' same value: dPA1(0) plus half of entry 0's column 2, for example 800 + 100 = 900.
            ' With an empty ObjDimList this indexing throws before any dimension is drawn.
            If Convert.ToDouble(ObjDimList(0)(10)) >= 50 And Convert.ToDouble(ObjDimList(0)(10)) <= 130 Then
                Dim dec4 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim dimX As String
                dimX = ObjDimList(0)(2)
                dimX = Replace(dimX, ".", dec4)
                v1Xunten = Convert.ToDouble(dimX)

                v1Xunten = Math.Round(v1Xunten, 4)


                pL1A(0) = dPA1(0) + v1Xunten / 2
                pL1A(1) = dPA1(1)
                pL1A(2) = dPA1(2)

            Else
                Dim dec4 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim dimX As String
                dimX = ObjDimList(0)(2)
                dimX = Replace(dimX, ".", dec4)
                v1Xunten = Convert.ToDouble(dimX)

                v1Xunten = Math.Round(v1Xunten, 4)

                pL1A(0) = dPA1(0) + v1Xunten / 2
                pL1A(1) = dPA1(1)
                pL1A(2) = dPA1(2)

            End If

            ' The end anchor is pA1(0) minus half of the last entry's column 2, for example 3200 -
            ' 100 = 3100. Both branches again compute the same value.
            ActDim = ObjDimList.Count - 1
            If Convert.ToDouble(ObjDimList(ActDim)(10)) >= 50 And Convert.ToDouble(ObjDimList(ActDim)(10)) <= 130 Then

                Dim dec5 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String

                dimX = ObjDimList(ActDim)(2)
                dimX = Replace(dimX, ".", dec5)
                v1Xunten = Convert.ToDouble(dimX)
                v1Xunten = Math.Round(v1Xunten, 4)

                pBMA(0) = pA1(0) - v1Xunten / 2
                pBMA(1) = pA1(1)
                pBMA(2) = pA1(2)

            Else
                Dim dec5 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Dim sPX As String
                Dim dimX As String
                Dim dimY As String

                dimX = ObjDimList(ActDim)(2)
                dimX = Replace(dimX, ".", dec5)
                v1Xunten = Convert.ToDouble(dimX)
                v1Xunten = Math.Round(v1Xunten, 4)

                pBMA(0) = pA1(0) - v1Xunten / 2
                pBMA(1) = pA1(1)
                pBMA(2) = pA1(2)

            End If
        End If

        ' Block-chain pair loop. Each neighbouring pair (i, i+1) gets one dimension between an
        ' edge of each entry. Each edge uses the entry's own column-2 half.
        If array.Contains(istdim) Then

            ActDim = ObjDimList.Count - 1

            ' ActDim >= 1 requires two entries, but the loop bound Count-3 means pairs are drawn
            ' only from four entries upward. With four entries, only pair (1, 2) is drawn; entry 0
            ' and the last entry never take part as i.
            If ActDim >= 1 Then


                For i As Integer = 1 To ObjDimList.Count - 3

                    If Convert.ToDouble(ObjDimList(i)(10)) >= 50 And Convert.ToDouble(ObjDimList(i)(10)) <= 130 Then

                        ' Both entries in 50–130: both points are left edges. For example, i at
                        ' 1000 with 200 and i+1 at 2000 with 300 give pB1E 900 and pL1E 1850.
                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= 50 And Convert.ToDouble(ObjDimList(i + 1)(10)) <= 130 Then


                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimX2 As String
                            Dim dimW As Double
                            Dim dimW2 As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX2 = ObjDimList(i)(2)
                            dimX2 = Replace(dimX2, ".", decP1)
                            dimW2 = Convert.ToDouble(dimX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten - dimW / 2
                            ' The pair points take pA1's Y while it is still in UCS. This is why
                            ' pA1 is translated only in the final block.
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben - dimW2 / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            ' Only the two pair points are translated here; pEMA was already
                            ' converted to world where it was set.
                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If


                            ' The first two points anchor the extension lines and pEMA fixes where
                            ' the dimension line runs. The rotation is BKSWinkel passed through
                            ' Trigo.DegToRad, and every AddDimRotated call in this method reads
                            ' BKSWinkel before it is reassigned at the end.
                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer

                            ' Update applies the layer change to the new entity before it is
                            ' collected.
                            dim10.Update()

                            allObj.Add(dim10)

                        Else

                            ' Entry i in 50–130 but i+1 not: the right edge of i+1 (2000 + 150 =
                            ' 2150 in the example) is measured against the left edge of i (900).
                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimX2 As String
                            Dim dimW As Double
                            Dim dimW2 As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX2 = ObjDimList(i)(2)
                            dimX2 = Replace(dimX2, ".", decP1)
                            dimW2 = Convert.ToDouble(dimX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten + dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben - dimW2 / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer

                            dim10.Update()

                            allObj.Add(dim10)

                        End If

                    Else

                        ' Entry i outside 50–130: when i+1's column 10 lies within 40 of i's, both
                        ' points are right edges. For example, 270 and 300 qualify, giving 1100
                        ' and 2150 with the numbers above.
                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= Convert.ToDouble(ObjDimList(i)(10) - 40) And Convert.ToDouble(ObjDimList(i + 1)(10)) <= Convert.ToDouble(ObjDimList(i)(10) + 40) Then

                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimX2 As String
                            Dim dimW As Double
                            Dim dimW2 As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX2 = ObjDimList(i)(2)
                            dimX2 = Replace(dimX2, ".", decP1)
                            dimW2 = Convert.ToDouble(dimX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten + dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben + dimW2 / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer

                            dim10.Update()

                            allObj.Add(dim10)

                        Else

                            ' Otherwise the left edge of i+1 is measured against the right edge of
                            ' i, for example 1850 against 1100.
                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimX2 As String
                            Dim dimW As Double
                            Dim dimW2 As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX2 = ObjDimList(i)(2)
                            dimX2 = Replace(dimX2, ".", decP1)
                            dimW2 = Convert.ToDouble(dimX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten - dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben + dimW2 / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer

                            dim10.Update()

                            allObj.Add(dim10)

                        End If


                    End If


                Next
            End If


        Else

            ' Pair loop for codes not in the list. It covers the same pairs as above, but both
            ' points are offset by half of entry i+1's column 2 only.
            ActDim = ObjDimList.Count - 1

            If ActDim >= 1 Then


                For i As Integer = 1 To ObjDimList.Count - 3

                    If Convert.ToDouble(ObjDimList(i)(10)) >= 50 And Convert.ToDouble(ObjDimList(i)(10)) <= 130 Then

                        If Convert.ToDouble(ObjDimList(i + 1)(10)) >= 50 And Convert.ToDouble(ObjDimList(i + 1)(10)) <= 130 Then


                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimW As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            ' With i at 1000 and i+1 at 2000 with 300, both left edges use 150,
                            ' giving pB1E 850 and pL1E 1850.
                            pL1E(0) = v1Xunten - dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben - dimW / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            ' Unlike the block-chain loop, the entity is collected here straight
                            ' after the layer is set.
                            dim10.Layer = BemLayer
                            allObj.Add(dim10)


                        Else

                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimW As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten + dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben - dimW / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer
                            allObj.Add(dim10)

                        End If

                    Else

                        ' This variant needs exact equality of the two column-10 values rather
                        ' than the ±40 window used in block-chain mode.
                        If ObjDimList(i + 1)(10) = ObjDimList(i)(10) Then

                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimW As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            pL1E(0) = v1Xunten + dimW / 2
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)

                            pB1E(0) = v1Xoben + dimW / 2
                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer
                            allObj.Add(dim10)

                        Else

                            Dim decP1 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim PX2 As String
                            Dim dimW As Double
                            sPX = ObjDimList(i + 1)(13)
                            sPX = Replace(sPX, ".", decP1)
                            v1Xunten = Convert.ToDouble(sPX)
                            PX2 = ObjDimList(i)(13)
                            PX2 = Replace(PX2, ".", decP1)
                            v1Xoben = Convert.ToDouble(PX2)
                            dimX = ObjDimList(i + 1)(2)
                            dimX = Replace(dimX, ".", decP1)
                            dimW = Convert.ToDouble(dimX)

                            ' In this case the positions come from column bL-1 of the rows, not
                            ' column 13. Both sides use half of entry i+1's column 2: for example,
                            ' 2000 and 1000 with 300 give pL1E 1850 and pB1E 1150.
                            pL1E(0) = Convert.ToDouble(ObjDimList(i + 1)(bL - 1)) - Convert.ToDouble(ObjDimList(i + 1)(2) / 2)
                            pL1E(1) = pA1(1)
                            pL1E(2) = pA1(2)


                            pB1E(0) = Convert.ToDouble(ObjDimList(i)(bL - 1)) + Convert.ToDouble(ObjDimList(i + 1)(2) / 2)

                            pB1E(1) = pA1(1)
                            pB1E(2) = pA1(2)

                            If Not bksw Then
                                pL1E = myDoc.Utility.TranslateCoordinates(pL1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pB1E = myDoc.Utility.TranslateCoordinates(pB1E, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pL1E(0) = Math.Round(pL1E(0), 4)
                                pL1E(1) = Math.Round(pL1E(1), 4)

                                pB1E(0) = Math.Round(pB1E(0), 4)
                                pB1E(1) = Math.Round(pB1E(1), 4)
                            End If

                            dim10 = myDoc.ModelSpace.AddDimRotated(pL1E, pB1E, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim10.Layer = BemLayer
                            allObj.Add(dim10)

                        End If


                    End If


                Next
            End If


        End If

        ' End dimensions join the outer entries to the inner anchors and are drawn only for codes
        ' in the list.
        If array.Contains(istdim) Then

            ActDim = ObjDimList.Count - 1

            If ActDim >= 1 Then
                ' An exception anywhere in this block is discarded. Dimensions already added stay
                ' in allObj, and the remaining end dimension is skipped.
                Try

                    ' And binds tighter than Or, so this reads as (A and B) or (C and D). It holds
                    ' when entry 1 is in 230–310 and entry 0 is in 230–310 or 50–130; entry 1's
                    ' right edge is then used.
                    If ObjDimList(0)(10) >= 230 And ObjDimList(0)(10) <= 310 And ObjDimList(1)(10) >= 230 And ObjDimList(1)(10) <= 310 Or ObjDimList(0)(10) >= 50 And ObjDimList(0)(10) <= 130 And ObjDimList(1)(10) >= 230 And ObjDimList(1)(10) <= 310 Then

                        Dim decP As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sPX As String
                        Dim dimX As String
                        Dim dimY As String
                        sPX = ObjDimList(1)(13)
                        sPX = Replace(sPX, ".", decP)
                        v1Xunten = Convert.ToDouble(sPX)
                        dimX = ObjDimList(1)(2)
                        dimX = Replace(dimX, ".", decP)
                        v1Xoben = Convert.ToDouble(dimX)

                        v1Xunten = Math.Round(v1Xunten, 4)
                        v1Xoben = Math.Round(v1Xoben, 4)

                        ' For example, entry 1 at 1500 with 200 gives pA1_1(0) 1600 on the pA1
                        ' line.
                        pA1_1(0) = v1Xunten + v1Xoben / 2
                        pA1_1(1) = pA1(1)
                        pA1_1(2) = pA1(2)

                        ' Both endpoints of dim1 are translated together. The flag then keeps the
                        ' final block from converting pL1A again.
                        If Not bksw Then

                            pA1_1 = myDoc.Utility.TranslateCoordinates(pA1_1, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                            pL1A = myDoc.Utility.TranslateCoordinates(pL1A, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                            pL1AWorld = True

                            pA1_1(0) = Math.Round(pA1_1(0), 4)
                            pA1_1(1) = Math.Round(pA1_1(1), 4)

                            pL1A(0) = Math.Round(pL1A(0), 4)
                            pL1A(1) = Math.Round(pL1A(1), 4)


                        End If




                        ' dim1 spans from entry 1's edge to the inner anchor pL1A, which lies half
                        ' of entry 0's column 2 beyond dPA1.
                        dim1 = myDoc.ModelSpace.AddDimRotated(pA1_1, pL1A, pEMA, Trigo.DegToRad(BKSWinkel))

                        dim1.Layer = BemLayer

                        dim1.Update()

                        allObj.Add(dim1)

                    Else
                        ' The test reads entry 1, and the point is taken from entry
                        ' 1: its left edge, column 13 minus half of column 2.
                        If ObjDimList(1)(10) >= 50 And ObjDimList(1)(10) <= 130 Then

                            Dim decP As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim dimY As String
                            sPX = ObjDimList(1)(13)
                            sPX = Replace(sPX, ".", decP)
                            v1Xunten = Convert.ToDouble(sPX)
                            dimX = ObjDimList(1)(2)
                            dimX = Replace(dimX, ".", decP)
                            v1Xoben = Convert.ToDouble(dimX)

                            v1Xunten = Math.Round(v1Xunten, 4)
                            v1Xoben = Math.Round(v1Xoben, 4)

                            pA1_1(0) = v1Xunten - v1Xoben / 2
                            pA1_1(1) = pA1(1)
                            pA1_1(2) = pA1(2)

                            If Not bksw Then

                                pA1_1 = myDoc.Utility.TranslateCoordinates(pA1_1, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pL1A = myDoc.Utility.TranslateCoordinates(pL1A, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                pL1AWorld = True

                                pA1_1(0) = Math.Round(pA1_1(0), 4)
                                pA1_1(1) = Math.Round(pA1_1(1), 4)

                                pL1A(0) = Math.Round(pL1A(0), 4)
                                pL1A(1) = Math.Round(pL1A(1), 4)


                            End If


                            dim1 = myDoc.ModelSpace.AddDimRotated(pA1_1, pL1A, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim1.Layer = BemLayer

                            dim1.Update()

                            allObj.Add(dim1)
                        End If
                    End If
                    ' The entry before the last one decides the far end dimension. In 230–310 its
                    ' right edge is used: for example, 2800 with 200 gives dPA2(0) 2900.
                    If ObjDimList(ActDim - 1)(10) >= 230 And ObjDimList(ActDim - 1)(10) <= 310 Then

                        Dim decP As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        Dim sPX As String
                        Dim dimX As String
                        Dim dimY As String
                        sPX = ObjDimList(ActDim - 1)(13)
                        sPX = Replace(sPX, ".", decP)
                        v1Xunten = Convert.ToDouble(sPX)
                        dimX = ObjDimList(ActDim - 1)(2)
                        dimX = Replace(dimX, ".", decP)
                        v1Xoben = Convert.ToDouble(dimX)

                        v1Xunten = Math.Round(v1Xunten, 4)
                        v1Xoben = Math.Round(v1Xoben, 4)

                        dPA2(0) = v1Xunten + v1Xoben / 2
                        dPA2(1) = pA1(1)
                        dPA2(2) = pA1(2)

                        ' pBMA is converted here together with dPA2 before both are passed to
                        ' AddDimRotated.
                        If Not bksw Then
                            pBMA = myDoc.Utility.TranslateCoordinates(pBMA, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                            dPA2 = myDoc.Utility.TranslateCoordinates(dPA2, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                            pBMA(0) = Math.Round(pBMA(0), 4)
                            pBMA(1) = Math.Round(pBMA(1), 4)

                            dPA2(0) = Math.Round(dPA2(0), 4)
                            dPA2(1) = Math.Round(dPA2(1), 4)
                        End If

                        ' dim5 joins pBMA, half a width inside pA1, to an edge of entry Count-2.
                        dim5 = myDoc.ModelSpace.AddDimRotated(pBMA, dPA2, pEMA, Trigo.DegToRad(BKSWinkel))

                        dim5.Layer = BemLayer

                        dim5.Update()

                        allObj.Add(dim5)

                    Else
                        ' In 50–130 the left edge is used instead, 2700 in the example. If column
                        ' 10 is in neither range, no dim5 is drawn.
                        If ObjDimList(ActDim - 1)(10) >= 50 And ObjDimList(ActDim - 1)(10) <= 130 Then

                            Dim decP As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Dim sPX As String
                            Dim dimX As String
                            Dim dimY As String
                            sPX = ObjDimList(ActDim - 1)(13)
                            sPX = Replace(sPX, ".", decP)
                            v1Xunten = Convert.ToDouble(sPX)
                            dimX = ObjDimList(ActDim - 1)(2)
                            dimX = Replace(dimX, ".", decP)
                            v1Xoben = Convert.ToDouble(dimX)

                            v1Xunten = Math.Round(v1Xunten, 4)
                            v1Xoben = Math.Round(v1Xoben, 4)

                            dPA2(0) = v1Xunten - v1Xoben / 2
                            dPA2(1) = pA1(1)
                            dPA2(2) = pA1(2)

                            If Not bksw Then
                                pBMA = myDoc.Utility.TranslateCoordinates(pBMA, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                                dPA2 = myDoc.Utility.TranslateCoordinates(dPA2, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                                pBMA(0) = Math.Round(pBMA(0), 4)
                                pBMA(1) = Math.Round(pBMA(1), 4)

                                dPA2(0) = Math.Round(dPA2(0), 4)
                                dPA2(1) = Math.Round(dPA2(1), 4)
                            End If
                            dim5 = myDoc.ModelSpace.AddDimRotated(pBMA, dPA2, pEMA, Trigo.DegToRad(BKSWinkel))

                            dim5.Layer = BemLayer

                            dim5.Update()

                            allObj.Add(dim5)
                        End If
                    End If

                Catch ex As Exception
                End Try
            End If
        End If

        Try
            ' pA1, dPA1 and DimTxtPos are converted only now, because the loops and end dimensions
            ' above copy pA1's UCS Y into their points.
            If Not bksw Then
                pA1 = myDoc.Utility.TranslateCoordinates(pA1, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                dPA1 = myDoc.Utility.TranslateCoordinates(dPA1, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                DimTxtPos = myDoc.Utility.TranslateCoordinates(DimTxtPos, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)

                pA1(0) = Math.Round(pA1(0), 4)
                pA1(1) = Math.Round(pA1(1), 4)

                dPA1(0) = Math.Round(dPA1(0), 4)
                dPA1(1) = Math.Round(dPA1(1), 4)

                DimTxtPos(0) = Math.Round(DimTxtPos(0), 4)
                DimTxtPos(1) = Math.Round(DimTxtPos(1), 4)

                ' In this block pL1A is converted only when there are exactly two entries and it was not converted above.
                If ObjDimList.Count = 2 And Not pL1AWorld Then
                    pL1A = myDoc.Utility.TranslateCoordinates(pL1A, gcCoordinateSystem.gcUCS, gcCoordinateSystem.gcWorld, 0)
                    pL1A(0) = Math.Round(pL1A(0), 4)
                    pL1A(1) = Math.Round(pL1A(1), 4)
                End If
            End If

            ' dim6 is the overall dimension from pA1 to dPA1 on the outer line DimTxtPos. In the
            ' Profil2 example it spans 3200 to 800, that is B1 = 2400.
            dim6 = myDoc.ModelSpace.AddDimRotated(pA1, dPA1, DimTxtPos, Trigo.DegToRad(BKSWinkel))
            dim6.Layer = BemLayer
            dim6.Update()

            allObj.Add(dim6)

            ' With two or more entries, dim11 spans pA1 to pBMA and dim2 spans pL1A to dPA1, both
            ' on the chain line pEMA.
            If ObjDimList.Count >= 2 Then

                dim11 = myDoc.ModelSpace.AddDimRotated(pA1, pBMA, pEMA, Trigo.DegToRad(BKSWinkel))
                dim11.Layer = BemLayer
                dim11.Update()

                allObj.Add(dim11)

                dim2 = myDoc.ModelSpace.AddDimRotated(pL1A, dPA1, pEMA, Trigo.DegToRad(BKSWinkel))
                dim2.Layer = BemLayer
                dim2.Update()

                allObj.Add(dim2)

            End If


        Catch ex As Exception
            ' Err.Description reports the exception text in a system-modal box. Dimensions created
            ' before the failure are still grouped below.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try


        ' The ArrayList is copied into a typed entity array for AppendItems. With no dimensions,
        ' ReDim to -1 yields an empty array.
        ReDim grp2(allObj.Count - 1)
        For i As Integer = 0 To allObj.Count - 1
            grp2(i) = allObj(i)
        Next

        ' The new dimensions join the section group, and Update applies the change.
        AcGrpSection.AppendItems(grp2)
        AcGrpSection.Update()
        ' Leaves the shared BKSWinkel holding its value passed through Trigo.DegToRad. Code that
        ' reads it after this call sees the converted value, not the one the dimensions above were
        ' rotated with.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)
    End Sub

End Class
