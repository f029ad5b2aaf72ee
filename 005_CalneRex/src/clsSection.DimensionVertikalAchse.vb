Imports System.Collections
Imports System.Globalization
Imports System.Math
Imports ZWCAD

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

#Region "CrossProfile"

    ''' <summary>
    ''' Places the vertical dimensions for one section axis: the overall height, the two end
    ''' dimensions and a chain between neighbouring rows of ObjDimList. All go on BemLayer and are
    ''' appended to AcGrpSection. bData(14) is the base height, and Px(0) is the x where the section
    ''' stands. bL is also the column read from each row for the axis position.
    ''' </summary>
    Private Sub DimensionVertikal_Achse(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)
        'bL=1 --> Primärachse, bL=2 --> Sekundärachse
        Dim bSW As Double
        ' bSO2 holds the Profil2 height that D1 is measured to, and bW1 records which Profil2
        ' angle range was met. Together with bSW for Profil1, they decide where the bottom of the
        ' overall height lies and which formula builds it below.
        Dim bSO2 As Double
        Dim bW1 As Boolean
        ' Each handle below keeps only the latest dimension of its kind, and dimObj4 is
        ' overwritten on every chain step. ptCol1, not these variables, holds every created
        ' dimension for grouping.
        Dim objdim3 As ZWCAD.ZcadDimension = Nothing 'Höhe
        Dim dimObj1 As ZWCAD.ZcadDimension = Nothing
        Dim dimObj4 As ZWCAD.ZcadDimension = Nothing
        Dim dimObj5 As ZWCAD.ZcadDimension = Nothing
        Dim auDimObj1 As ZWCAD.ZcadDimension = Nothing
        Dim auDimObj2 As ZWCAD.ZcadDimension = Nothing

        ' objAcDimGrp is filled from ptCol1 at the end and passed as an entity array to
        ' AcGrpSection.AppendItems. The ReDim further down gives it only a start size, and the
        ' final ReDim replaces it.
        Dim objAcDimGrp() As ZWCAD.ZcadEntity
        ' ptCol1 collects every dimension in creation order: chain steps, list-layout end
        ' dimensions, then the overall height and the two end dimensions. The group receives them
        ' in that order.
        Dim ptCol1 As ArrayList

        ' D1 is bSO2 minus bSW, the height gap between the two profile references. It is
        ' subtracted from bData(14) to place the bottom of the overall height.
        Dim D1 As Double
        ' bLwk holds the row index used for the lower end. It is Count - 2 in the chain layout and
        ' Count - 1 in the list layout.
        Dim bLwk As Integer
        Dim ori() As Double
        ' orU and ori_u are the bottom and top of the overall height, and oru2 and oru1 are the
        ' bottom and top inner edges. Basis and orTxt fix the two dimension-line positions. All of
        ' them are built in UCS and moved to world when bksw is False.
        Dim orU(2) As Double
        ' orD1 and orD2 are the row 1 and row Count - 2 edge points, and only the list-layout end
        ' block uses them. ori_o and ori_u2 are the upper and lower points of the current chain
        ' step.
        Dim orD1(2) As Double
        Dim orD2(2) As Double
        Dim ori_u(2) As Double
        Dim ori_o(2) As Double
        Dim ori_u2(2) As Double
        Dim Basis(2) As Double
        Dim oru1(2) As Double
        Dim oru2(2) As Double
        Dim orTxt(2) As Double
        Dim bLw As Integer
        ' s1 to s4 are scratch values shared by every block. Each block assigns the ones it reads,
        ' except the chain branches that rely on the values read at the top of the first loop.
        Dim s1, s2, s3, s4 As Double
        Dim dimList As ArrayList
        ' bLp_o and bLp_u start at 0, so an empty Pa4(0) or Pa5(0) gives no half offset for the
        ' dimension lines.
        Dim bLp_o As Double
        Dim bLp_u As Double
        Dim SymbolNr As Integer

        Dim bData_Lp_o As String
        Dim bData_Lp_u As String
        Dim SpalteC As String
        Dim InpS1 As String
        Dim ptc1 As Double
        Dim bLen As Integer
        ReDim ori(2)
        ' Each dimList row is read by column: 10 is tested as an angle in degrees, 14 and bL as
        ' positions, and 2 is halved to reach an edge.
        dimList = ObjDimList
        Dim arNotPosSymbols As Integer()

        Dim Massstab As Double = 1.0 * myDoc.GetVariable("DIMSCALE")

        ReDim objAcDimGrp(0)
        ptCol1 = New ArrayList

        ' Pa4(0) and Pa5(0) are read as text so that the empty case can be caught before any
        ' numeric conversion.
        bData_Lp_o = CStr(Pa4(0))
        bData_Lp_u = CStr(Pa5(0))

        ' SpalteC only chooses which of the two values supplies ptc1. It has no other effect in
        ' this method.
        SpalteC = CStr(Profil1(7))
        bLp_o = 0
        bLp_u = 0

        If bData_Lp_o <> "" Then
            bLp_o = Convert.ToDouble(bData_Lp_o)
        End If

        If bData_Lp_u <> "" Then
            bLp_u = Convert.ToDouble(bData_Lp_u)
        End If

        ' ptc1 pushes both dimension lines further from Px(0) by half of the chosen value. For
        ' example, Pa4(0) = 10 with Profil1(7) other than "1" gives ptc1 = 5.
        ptc1 = 0
        ' Profil1(7) = "1" takes half of Pa5(0); any other value takes half of Pa4(0). An empty
        ' entry counts as 0.
        If SpalteC = "1" Then
            ptc1 = bLp_u / 2
        Else
            ptc1 = bLp_o / 2
        End If

        ' In VB, And binds tighter than Or, so this test is (320..360) Or (0..40), with both ends
        ' inclusive. And and Or do not short-circuit, so column 10 is converted four times and
        ' must be numeric. In this range bSW is Profil1(14) plus Profil1(2). In 140..220 it is
        ' Profil1(14) alone, and for any other angle bSW keeps its default of 0.
        If Convert.ToDouble(Profil1(10)) >= 320 And Convert.ToDouble(Profil1(10)) <= 360 Or Convert.ToDouble(Profil1(10)) >= 0 And Convert.ToDouble(Profil1(10)) <= 40 Then
            Dim bSRV As String
            Dim bSRV2 As String
            Dim bSRV3 As String
            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSRV2 = CStr(Profil1(14))
            bSRV2 = Replace(bSRV2, ".", bSRV)
            s1 = Convert.ToDouble(bSRV2)

            bSRV3 = CStr(Profil1(2))
            bSRV3 = Replace(bSRV3, ".", bSRV)
            s2 = Convert.ToDouble(bSRV3)

            ' Coordinates are held at 4 decimals here and after every translation, so equal inputs
            ' give equal points.
            s1 = Math.Round(s1, 4)
            s2 = Math.Round(s2, 4)
            bSW = s1 + s2
        End If

        ' Example: Profil1(10) = 180 and Profil1(14) = 50 give bSW = 50. Unlike the 0..40 case,
        ' the Profil1(2) value is not added here.
        If Convert.ToDouble(Profil1(10)) >= 140 And Convert.ToDouble(Profil1(10)) <= 220 Then
            bSW = Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            bSW = Math.Round(bSW, 4)

        End If

        ' These are the same ranges, applied to Profil2. When neither range matches, bSO2 stays 0
        ' and bW1 stays False, so the Else branch below builds the points.
        If Convert.ToDouble(Profil2(10)) >= 320 And Convert.ToDouble(Profil2(10)) <= 360 Or Convert.ToDouble(Profil2(10)) >= 0 And Convert.ToDouble(Profil2(10)) <= 40 Then
            ' CDbl parses Profil2(14) with the current culture and no separator swap. bW1 = True
            ' then selects the branch that adds Profil2(2) to the top point.
            bSO2 = CDbl(Profil2(14))
            bSO2 = Math.Round(bSO2, 4)
            bW1 = True
        End If

        ' For Profil2, the 140..220 case subtracts column 2. For example, Profil2(14) = 150 and
        ' Profil2(2) = 8 give bSO2 = 142.
        If Convert.ToDouble(Profil2(10)) >= 140 And Convert.ToDouble(Profil2(10)) <= 220 Then
            Dim bSRV As String
            Dim bSRV2 As String
            Dim bSRV3 As String

            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSRV2 = CStr(Profil2(14))
            bSRV2 = Replace(bSRV2, ".", bSRV)
            s1 = Convert.ToDouble(bSRV2)

            bSRV3 = CStr(Profil2(2))
            bSRV3 = Replace(bSRV3, ".", bSRV)
            s2 = Convert.ToDouble(bSRV3)

            s1 = Math.Round(s1, 4)
            s2 = Math.Round(s2, 4)
            bSO2 = s1 - s2
            bW1 = False
        End If

        ' Worked example: Profil1 at angle 0 with Profil1(14)=50 and Profil1(2)=10 gives bSW = 60.
        ' Profil2 at angle 0 with Profil2(14)=150 gives bSO2 = 150, so D1 = 90.
        D1 = bSO2 - bSW
        D1 = Math.Round(D1, 4)

        ' An empty parameter leaves SymbolNr at 0, which arNotPosSymbols contains, so it selects
        ' the list layout.
        InpS1 = m_str_Parameters(0, 8)
        SymbolNr = 0
        If InpS1 <> "" Then
            ' Text that is not an integer makes Convert.ToInt32 throw, and no handler in this
            ' method surrounds this call.
            SymbolNr = Convert.ToInt32(InpS1)
        End If

        ' Symbol numbers in this list switch the end points, the chain rules and the extra end
        ' dimensions further down.
        arNotPosSymbols = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}

        ' The bottom is bData(14) minus Profil1(2) minus D1, and the top is bData(14) plus
        ' Profil2(2). Continuing the D1 example with bData(14)=100 and Profil2(2)=8: orU(1) = 100
        ' - 10 - 90 = 0 and ori_u(1) = 108, so the overall height reads 108.
        If bW1 = True Then
            Dim bSRV As String
            Dim bSRV2 As String
            Dim bSRV3 As String
            Dim bSRV4 As String
            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSRV2 = bData(14)
            bSRV2 = Replace(bSRV2, ".", bSRV)
            s1 = Convert.ToDouble(bSRV2)

            bSRV3 = CStr(Profil1(2))
            bSRV3 = Replace(bSRV3, ".", bSRV)
            s2 = Convert.ToDouble(bSRV3)

            bSRV4 = CStr(Profil2(2))
            bSRV4 = Replace(bSRV4, ".", bSRV)
            s3 = Convert.ToDouble(bSRV4)

            s1 = Math.Round(s1, 4)
            s2 = Math.Round(s2, 4)
            s3 = Math.Round(s3, 4)

            ' Both ends share x = Px(0) and z = 0, so the two points of the overall height differ
            ' only in y while in UCS.
            orU(0) = Px(0)
            orU(0) = Math.Round(orU(0), 4)
            orU(1) = s1 - s2 - D1
            orU(2) = 0
            ori_u(0) = Px(0)
            ori_u(0) = Math.Round(ori_u(0), 4)
            ori_u(1) = s1 + s3
            ori_u(2) = 0
        Else
            ' In this case the top is bData(14) itself, and the bottom also subtracts Profil2(2).
            ' Example: Profil1 at 0 with (14)=50 and (2)=10 gives bSW = 60. Profil2 at 180 with
            ' (14)=150 and (2)=8 gives bSO2 = 142 and D1 = 82. With bData(14)=100, orU(1) = 100 -
            ' 82 - 10 - 8 = 0 and ori_u(1) = 100.
            Dim bSRV As String
            Dim bSSV As String
            Dim bSOV As String
            Dim bSOV2 As String

            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSSV = bData(14)
            bSSV = Replace(bSSV, ".", bSRV)
            s1 = Convert.ToDouble(bSSV)

            bSOV = CStr(Profil1(2))
            bSOV = Replace(bSOV, ".", bSRV)
            s2 = Convert.ToDouble(bSOV)

            bSOV2 = CStr(Profil2(2))
            bSOV2 = Replace(bSOV2, ".", bSRV)
            s3 = Convert.ToDouble(bSOV2)

            s1 = Math.Round(s1, 4)
            s2 = Math.Round(s2, 4)
            s3 = Math.Round(s3, 4)

            orU(0) = Px(0)
            orU(0) = Math.Round(orU(0), 4)
            orU(1) = s1 - D1 - s2 - s3
            orU(2) = 0
            ori_u(0) = Px(0)
            ori_u(0) = Math.Round(ori_u(0), 4)
            ori_u(1) = s1
            ori_u(2) = 0
        End If

        ' With SLDirections True the dimension lines go on the lower-x side of Px(0), and the
        ' chain line sits 7 * DIMSCALE back toward Px(0). With False, both are mirrored to the
        ' higher-x side.
        If SLDirections = True Then

            ' Basis and orTxt take their y from bData(14) and their z as 0. Their x values set
            ' where the two dimension lines stand relative to Px(0).
            Dim bSRV_H As String
            Dim bSDVH As String
            Dim bSH As Double
            bSRV_H = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSDVH = bData(14)
            bSDVH = Replace(bSDVH, ".", bSRV_H)
            bSH = Convert.ToDouble(bSDVH)

            bSH = Math.Round(bSH, 4)

            ' Without CentreAlign the half offset is dropped, and the overall line sits exactly 42
            ' * DIMSCALE from Px(0).
            If CentreAlign = False Then ptc1 = 0

            ' Example: Px(0) = 500, DIMSCALE = 1, CentreAlign True and ptc1 = 5 give Basis(0) =
            ' 453 and orTxt(0) = 460.
            Basis(0) = Px(0) - 42 * Massstab - ptc1
            Basis(0) = Math.Round(Basis(0), 4)
            Basis(1) = bSH
            Basis(2) = 0

            ' Basis is not translated here. It stays in UCS until the final block, where it is
            ' moved together with orU and ori_u.
            orTxt(0) = Basis(0) + 7 * Massstab
            orTxt(0) = Math.Round(orTxt(0), 4)
            orTxt(1) = Basis(1)
            orTxt(2) = Basis(2)
            If bksw = False Then
                ' orTxt is translated once here and then shared as the dimension-line point by
                ' every chain and end dimension below, so it must not be translated again. The
                ' final 0 passes the array as a point, not a displacement.
                orTxt = myDoc.Utility.TranslateCoordinates(orTxt, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                orTxt(0) = Math.Round(orTxt(0), 4)
                orTxt(1) = Math.Round(orTxt(1), 4)
            End If

        Else

            Dim bSRV_H As String
            Dim bSDVH As String
            Dim bSH As Double
            bSRV_H = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            bSDVH = bData(14)
            bSDVH = Replace(bSDVH, ".", bSRV_H)
            bSH = Convert.ToDouble(bSDVH)

            bSH = Math.Round(bSH, 4)

            If CentreAlign = False Then ptc1 = 0

            ' Mirrored example: Px(0) = 500, DIMSCALE = 1 and ptc1 = 5 give Basis(0) = 547 and
            ' orTxt(0) = 540.
            Basis(0) = Px(0) + 42 * Massstab + ptc1
            Basis(0) = Math.Round(Basis(0), 4)
            Basis(1) = bSH
            Basis(2) = 0


            orTxt(0) = Basis(0) - 7 * Massstab
            orTxt(0) = Math.Round(orTxt(0), 4)
            orTxt(1) = Basis(1)
            orTxt(2) = Basis(2)
            If bksw = False Then
                orTxt = myDoc.Utility.TranslateCoordinates(orTxt, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                orTxt(0) = Math.Round(orTxt(0), 4)
                orTxt(1) = Math.Round(orTxt(1), 4)
            End If
        End If

        ' Not binds tighter than And, so the test is (symbol not listed) And (at least two rows).
        ' And evaluates both sides, but neither side reads a row, so an empty list does not fail
        ' here.
        If Not arNotPosSymbols.Contains(SymbolNr) And dimList.Count >= 2 Then

            ' Rows 1 and Count - 2 give the outer edges in this layout; row 0 and the last row are
            ' not read. An angle in 140..220 takes the axis position minus half of column 2, any
            ' other angle plus half. A single row has no row 1 and draws no end dimension, so it
            ' takes the branch below, which reads row 0 only.
            If Convert.ToDouble(dimList(1)(10)) >= 140 And Convert.ToDouble(dimList(1)(10)) <= 220 Then
                ' Example: row 1 at angle 180 with axis value 90 and column 2 = 10 gives oru1(1) =
                ' 85. At angle 0 the same row gives 95. oru1 takes x from ori_u and oru2 takes x
                ' from orU, and both are Px(0).
                oru1(0) = ori_u(0)
                oru1(1) = Convert.ToDouble(dimList(1)(bL)) - Convert.ToDouble(dimList(1)(2) / 2)
                oru1(2) = ori_u(2)
            Else
                oru1(0) = ori_u(0)
                oru1(1) = Convert.ToDouble(dimList(1)(bL)) + Convert.ToDouble(dimList(1)(2) / 2)
                oru1(2) = ori_u(2)
            End If

            ' With exactly two rows, bLwk is 0. The lower edge then comes from row 0 and the upper
            ' edge from row 1.
            bLwk = dimList.Count - 2
            If Convert.ToDouble(dimList(bLwk)(10)) >= 140 And Convert.ToDouble(dimList(bLwk)(10)) <= 220 Then
                oru2(0) = orU(0)
                oru2(1) = Convert.ToDouble(dimList(bLwk)(bL)) - Convert.ToDouble(dimList(bLwk)(2) / 2)
                oru2(2) = orU(2)
            Else
                oru2(0) = orU(0)
                oru2(1) = Convert.ToDouble(dimList(bLwk)(bL)) + Convert.ToDouble(dimList(bLwk)(2) / 2)
                oru2(2) = orU(2)
            End If

        Else

            Dim bSRV As String
            Dim bSDVH As String
            Dim bSDVK As String
            ' In this layout the edges come from the overall points. The top moves down by half of
            ' column 2 of the last row, and the bottom moves up by half of column 2 of row 0. At
            ' least one row is required.
            bLwk = dimList.Count - 1

            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            ' Example: ori_u(1) = 108 with last-row column 2 = 6 gives oru1(1) = 105. orU(1) = 0
            ' with row-0 column 2 = 4 gives oru2(1) = 2.
            bSDVH = CStr(dimList(bLwk)(2))
            bSDVH = Replace(bSDVH, ".", bSRV)
            s1 = Convert.ToDouble(bSDVH)

            bSDVK = CStr(dimList(0)(2))
            bSDVK = Replace(bSDVK, ".", bSRV)
            s2 = Convert.ToDouble(bSDVK)

            s1 = Math.Round(s1, 4)
            s2 = Math.Round(s2, 4)

            oru1(0) = ori_u(0)
            oru1(1) = ori_u(1) - (s1 / 2)
            oru1(2) = ori_u(2)

            oru2(0) = orU(0)
            oru2(1) = orU(1) + (s2 / 2)
            oru2(2) = orU(2)
        End If

        ' bLw feeds only the >= 1 tests. Both loops take their bound from dimList.Count directly.
        bLw = dimList.Count
        If Not arNotPosSymbols.Contains(SymbolNr) Then
            If bLw >= 1 Then
                ' The chain skips row 0 and the last two rows, and i + 1 reaches at most Count -
                ' 2. With fewer than four rows the body never runs; the bLw >= 1 test does not
                ' change that.
                For i As Integer = 1 To dimList.Count - 3
                    ' s1, s2 and s3 are read here on every step, and the branches that do not
                    ' reload them use these values. Without these lines, those branches would use
                    ' values left over from an earlier step or block.
                    Dim bSRV_K As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    s1 = Math.Round(Convert.ToDouble(Replace(CStr(dimList(i + 1)(14)), ".", bSRV_K)), 4)
                    s2 = Math.Round(Convert.ToDouble(Replace(CStr(dimList(i + 1)(2)), ".", bSRV_K)), 4)
                    s3 = Math.Round(Convert.ToDouble(Replace(CStr(dimList(i)(14)), ".", bSRV_K)), 4)
                    ' Each step dimensions from an edge of row i + 1 to an edge of row i. Whether
                    ' the half of column 2 is added or subtracted follows from whether that row's
                    ' angle lies in 140..220.
                    If Convert.ToDouble(dimList(i)(10)) >= 140 And Convert.ToDouble(dimList(i)(10)) <= 220 Then
                        ' When both rows are in 140..220, both points subtract half of row i + 1's
                        ' column 2. Example: row i + 1 at 120 with column 2 = 10 and row i at 100
                        ' give 115 and 95, a step of 20.
                        If Convert.ToDouble(dimList(i + 1)(10)) >= 140 And Convert.ToDouble(dimList(i + 1)(10)) <= 220 Then
                            Dim bSRV As String
                            Dim bSDVA As String
                            Dim bSDVB As String
                            Dim bSDVC As String
                            Dim bSDVD As String

                            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            bSDVA = CStr(dimList(i + 1)(14))
                            bSDVA = Replace(bSDVA, ".", bSRV)
                            s1 = Convert.ToDouble(bSDVA)

                            bSDVB = CStr(dimList(i + 1)(2))
                            bSDVB = Replace(bSDVB, ".", bSRV)
                            s2 = Convert.ToDouble(bSDVB)

                            bSDVC = CStr(dimList(i)(14))
                            bSDVC = Replace(bSDVC, ".", bSRV)
                            s3 = Convert.ToDouble(bSDVC)

                            bSDVD = CStr(dimList(i)(2))
                            bSDVD = Replace(bSDVD, ".", bSRV)
                            s4 = Convert.ToDouble(bSDVD)

                            s1 = Math.Round(s1, 4)
                            s2 = Math.Round(s2, 4)
                            s3 = Math.Round(s3, 4)
                            s4 = Math.Round(s4, 4)

                            ' Both chain points take x from orU(0), which is still in UCS here, so
                            ' each step lies on the axis x before it is translated.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 - s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 - s2 / 2
                            ori_u2(2) = orU(2)

                            ' When bksw is False, the points are built in UCS and are moved to
                            ' world before AddDimRotated. When it is True, they are used as they
                            ' are.
                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            ' Every dimension measures along 90 + BKSWinkel degrees, which is
                            ' vertical turned by BKSWinkel.
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)
                        Else
                            ' When row i is in 140..220 but row i + 1 is not, the upper point adds
                            ' half and the lower point subtracts it. Both halves use row i + 1's
                            ' column 2 from the values read at the top of the loop.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 + s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 - s2 / 2
                            ori_u2(2) = orU(2)

                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)
                        End If
                    Else

                        ' When row i is outside 140..220, this compares column 10 of both rows as
                        ' stored. It is an exact match test rather than the numeric range tests
                        ' used elsewhere.
                        If dimList(i + 1)(10) = dimList(i)(10) Then

                            ' With the same angle, both points add half of row i + 1's column 2.
                            ' Example: 120 and 100 with column 2 = 10 give 125 and 105.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 + s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 + s2 / 2
                            ori_u2(2) = orU(2)

                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)

                        Else
                            ' With different angles, the upper point subtracts half and the lower
                            ' point adds it, both still using row i + 1's column 2.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 - s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 + s2 / 2
                            ori_u2(2) = orU(2)

                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)
                        End If
                    End If
                Next
            End If
        Else

            ' The list layout visits the same rows as above. Where the rows differ, the lower
            ' point uses row i's own column 2, and the non-140..220 case matches angles by a
            ' 40-degree window instead of by equality.
            If bLw >= 1 Then
                For i As Integer = 1 To dimList.Count - 3
                    If Convert.ToDouble(dimList(i)(10)) >= 140 And Convert.ToDouble(dimList(i)(10)) <= 220 Then
                        If Convert.ToDouble(dimList(i + 1)(10)) >= 140 And Convert.ToDouble(dimList(i + 1)(10)) <= 220 Then
                            Dim bSRV As String
                            Dim bSDVA As String
                            Dim bSDVB As String
                            Dim bSDVC As String
                            Dim bSDVD As String

                            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            bSDVA = CStr(dimList(i + 1)(14))
                            bSDVA = Replace(bSDVA, ".", bSRV)
                            s1 = Convert.ToDouble(bSDVA)

                            bSDVB = CStr(dimList(i + 1)(2))
                            bSDVB = Replace(bSDVB, ".", bSRV)
                            s2 = Convert.ToDouble(bSDVB)

                            bSDVC = CStr(dimList(i)(14))
                            bSDVC = Replace(bSDVC, ".", bSRV)
                            s3 = Convert.ToDouble(bSDVC)

                            bSDVD = CStr(dimList(i)(2))
                            bSDVD = Replace(bSDVD, ".", bSRV)
                            s4 = Convert.ToDouble(bSDVD)

                            s1 = Math.Round(s1, 4)
                            s2 = Math.Round(s2, 4)
                            s3 = Math.Round(s3, 4)
                            s4 = Math.Round(s4, 4)

                            ori_o(0) = orU(0)
                            ori_o(1) = s1 - s2 / 2
                            ori_o(2) = orU(2)

                            ' With equal values in column 2, s2 and s4 are the same, so s3 - s2 /
                            ' 2 gives the same point as s3 - s4 / 2.
                            If dimList(i + 1)(2) = dimList(i)(2) Then
                                ori_u2(0) = orU(0)
                                ori_u2(1) = s3 - s2 / 2
                                ori_u2(2) = orU(2)
                                If bksw = False Then
                                    ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_o(0) = Math.Round(ori_o(0), 4)
                                    ori_o(1) = Math.Round(ori_o(1), 4)
                                    ori_u2(0) = Math.Round(ori_u2(0), 4)
                                    ori_u2(1) = Math.Round(ori_u2(1), 4)
                                End If
                                dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                                dimObj4.Layer = BemLayer
                                ptCol1.Add(dimObj4)
                            Else
                                ' When column 2 differs, each point uses its own row's half.
                                ' Example: row i + 1 at 120 with 10 and row i at 100 with 6 give
                                ' 115 and 97.
                                ori_u2(0) = orU(0)
                                ori_u2(1) = s3 - s4 / 2
                                ori_u2(2) = orU(2)
                                If bksw = False Then
                                    ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_o(0) = Math.Round(ori_o(0), 4)
                                    ori_o(1) = Math.Round(ori_o(1), 4)
                                    ori_u2(0) = Math.Round(ori_u2(0), 4)
                                    ori_u2(1) = Math.Round(ori_u2(1), 4)
                                End If
                                dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                                dimObj4.Layer = BemLayer
                                ptCol1.Add(dimObj4)
                            End If

                        Else
                            ' When row i is in 140..220 and row i + 1 is not, the upper point adds
                            ' half of row i + 1's column 2 and the lower point subtracts half of
                            ' row i's.
                            Dim bSRV As String
                            Dim bSDVA As String
                            Dim bSDVB As String
                            Dim bSDVC As String
                            Dim bSDVD As String

                            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            bSDVA = CStr(dimList(i + 1)(14))
                            bSDVA = Replace(bSDVA, ".", bSRV)
                            s1 = Convert.ToDouble(bSDVA)

                            bSDVB = CStr(dimList(i + 1)(2))
                            bSDVB = Replace(bSDVB, ".", bSRV)
                            s2 = Convert.ToDouble(bSDVB)

                            bSDVC = CStr(dimList(i)(14))
                            bSDVC = Replace(bSDVC, ".", bSRV)
                            s3 = Convert.ToDouble(bSDVC)

                            bSDVD = CStr(dimList(i)(2))
                            bSDVD = Replace(bSDVD, ".", bSRV)
                            s4 = Convert.ToDouble(bSDVD)

                            s1 = Math.Round(s1, 4)
                            s2 = Math.Round(s2, 4)
                            s3 = Math.Round(s3, 4)
                            s4 = Math.Round(s4, 4)

                            ori_o(0) = orU(0)
                            ori_o(1) = s1 + s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 - s4 / 2
                            ori_u2(2) = orU(2)
                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)
                        End If
                    Else
                        ' Row i + 1 counts as matching row i when its angle lies within 40 degrees
                        ' either side of row i's angle.
                        If Convert.ToDouble(dimList(i + 1)(10)) >= Convert.ToDouble(dimList(i)(10) - 40) And Convert.ToDouble(dimList(i + 1)(10)) <= Convert.ToDouble(dimList(i)(10) + 40) Then
                            Dim bSRV As String
                            Dim bSDVA As String
                            Dim bSDVB As String
                            Dim bSDVC As String
                            Dim bSDVD As String

                            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            bSDVA = CStr(dimList(i + 1)(14))
                            bSDVA = Replace(bSDVA, ".", bSRV)
                            s1 = Convert.ToDouble(bSDVA)

                            bSDVB = CStr(dimList(i + 1)(2))
                            bSDVB = Replace(bSDVB, ".", bSRV)
                            s2 = Convert.ToDouble(bSDVB)

                            ' In these two branches the lower point comes from the axis column bL
                            ' of row i, not from column 14.
                            bSDVC = CStr(dimList(i)(bL))
                            bSDVC = Replace(bSDVC, ".", bSRV)
                            s3 = Convert.ToDouble(bSDVC)

                            bSDVD = CStr(dimList(i)(2))
                            bSDVD = Replace(bSDVD, ".", bSRV)
                            s4 = Convert.ToDouble(bSDVD)

                            s1 = Math.Round(s1, 4)
                            s2 = Math.Round(s2, 4)
                            s3 = Math.Round(s3, 4)
                            s4 = Math.Round(s4, 4)

                            ' With matching angles, both points add half. The upper point uses row
                            ' i + 1's column 2, and the lower point uses row i's, or s2 when the
                            ' two are equal.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 + s2 / 2
                            ori_o(2) = orU(2)

                            If dimList(i + 1)(2) = dimList(i)(2) Then
                                ori_u2(0) = orU(0)
                                ori_u2(1) = s3 + s2 / 2
                                ori_u2(2) = orU(2)
                                If bksw = False Then
                                    ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_o(0) = Math.Round(ori_o(0), 4)
                                    ori_o(1) = Math.Round(ori_o(1), 4)
                                    ori_u2(0) = Math.Round(ori_u2(0), 4)
                                    ori_u2(1) = Math.Round(ori_u2(1), 4)
                                End If
                                dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                                dimObj4.Layer = BemLayer
                                ptCol1.Add(dimObj4)
                            Else
                                ori_u2(0) = orU(0)
                                ori_u2(1) = s3 + s4 / 2
                                ori_u2(2) = orU(2)
                                If bksw = False Then
                                    ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                    ori_o(0) = Math.Round(ori_o(0), 4)
                                    ori_o(1) = Math.Round(ori_o(1), 4)
                                    ori_u2(0) = Math.Round(ori_u2(0), 4)
                                    ori_u2(1) = Math.Round(ori_u2(1), 4)
                                End If
                                dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                                dimObj4.Layer = BemLayer
                                ptCol1.Add(dimObj4)
                            End If

                        Else
                            Dim bSRV As String
                            Dim bSDVA As String
                            Dim bSDVB As String
                            Dim bSDVC As String
                            Dim bSDVD As String

                            bSRV = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            bSDVA = CStr(dimList(i + 1)(14))
                            bSDVA = Replace(bSDVA, ".", bSRV)
                            s1 = Convert.ToDouble(bSDVA)

                            bSDVB = CStr(dimList(i + 1)(2))
                            bSDVB = Replace(bSDVB, ".", bSRV)
                            s2 = Convert.ToDouble(bSDVB)

                            bSDVC = CStr(dimList(i)(bL))
                            bSDVC = Replace(bSDVC, ".", bSRV)
                            s3 = Convert.ToDouble(bSDVC)

                            bSDVD = CStr(dimList(i)(2))
                            bSDVD = Replace(bSDVD, ".", bSRV)
                            s4 = Convert.ToDouble(bSDVD)

                            s1 = Math.Round(s1, 4)
                            s2 = Math.Round(s2, 4)
                            s3 = Math.Round(s3, 4)
                            s4 = Math.Round(s4, 4)

                            ' With angles apart, the upper point subtracts half of row i + 1's
                            ' column 2 and the lower point adds half of row i's. Example: 120 with
                            ' 10, and an axis value of 100 with 6, give 115 and 103.
                            ori_o(0) = orU(0)
                            ori_o(1) = s1 - s2 / 2
                            ori_o(2) = orU(2)

                            ori_u2(0) = orU(0)
                            ori_u2(1) = s3 + s4 / 2
                            ori_u2(2) = orU(2)
                            If bksw = False Then
                                ori_o = myDoc.Utility.TranslateCoordinates(ori_o, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_u2 = myDoc.Utility.TranslateCoordinates(ori_u2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                                ori_o(0) = Math.Round(ori_o(0), 4)
                                ori_o(1) = Math.Round(ori_o(1), 4)
                                ori_u2(0) = Math.Round(ori_u2(0), 4)
                                ori_u2(1) = Math.Round(ori_u2(1), 4)
                            End If
                            dimObj4 = myDoc.ModelSpace.AddDimRotated(ori_o, ori_u2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            dimObj4.Layer = BemLayer
                            ptCol1.Add(dimObj4)
                        End If
                    End If
                Next
            End If
        End If


        ' This block runs only for symbols in the list. It adds one dimension from the bottom edge
        ' to row 1 and one from row Count - 2 to the top edge. Any exception inside is swallowed;
        ' dimensions already added stay in ptCol1 and are still grouped.
        If arNotPosSymbols.Contains(SymbolNr) Then
            ' bLen is the last row index, so bLen - 1 below is row Count - 2.
            bLen = dimList.Count - 1

            ' bLen >= 1 means at least two rows, so dimList(1) and dimList(bLen - 1) both exist.
            If bLen >= 1 Then
                Try
                    If dimList(1)(10) >= 320 And dimList(1)(10) <= 360 Or dimList(1)(10) >= 0 And dimList(1)(10) <= 40 Then
                        Dim bSRV_O As String
                        Dim broa As String
                        Dim brua As String

                        bSRV_O = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        broa = CStr(dimList(1)(14))
                        broa = Replace(broa, ".", bSRV_O)
                        s1 = Convert.ToDouble(broa)

                        brua = CStr(dimList(1)(2))
                        brua = Replace(brua, ".", bSRV_O)
                        s2 = Convert.ToDouble(brua)

                        s1 = Math.Round(s1, 4)
                        s2 = Math.Round(s2, 4)

                        ' orD1 takes x from orU(0), which is still in UCS, so it is translated
                        ' together with oru2 just below.
                        orD1(0) = orU(0)
                        orD1(1) = s1 + s2 / 2
                        orD1(2) = orU(2)

                        If bksw = False Then
                            ' In this path oru2, and oru1 further down, are translated in place.
                            ' Both are used again for dimObj1 and auDimObj1 at the end, so they
                            ' must not be translated a second time.
                            oru2 = myDoc.Utility.TranslateCoordinates(oru2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            orD1 = myDoc.Utility.TranslateCoordinates(orD1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            oru2(0) = Math.Round(oru2(0), 4)
                            oru2(1) = Math.Round(oru2(1), 4)
                            orD1(0) = Math.Round(orD1(0), 4)
                            orD1(1) = Math.Round(orD1(1), 4)
                        End If
                        ' Example: row 1 at angle 0 with column 14 = 20 and column 2 = 4 gives
                        ' orD1(1) = 22. With oru2(1) = 2, this dimension reads 20.
                        dimObj5 = myDoc.ModelSpace.AddDimRotated(orD1, oru2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                        dimObj5.Layer = BemLayer
                        ptCol1.Add(dimObj5)

                    Else
                        Dim bSRV_O As String
                        Dim broa As String
                        Dim brua As String

                        bSRV_O = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        broa = CStr(dimList(1)(14))
                        broa = Replace(broa, ".", bSRV_O)
                        s1 = Convert.ToDouble(broa)

                        brua = CStr(dimList(1)(2))
                        brua = Replace(brua, ".", bSRV_O)
                        s2 = Convert.ToDouble(brua)

                        s1 = Math.Round(s1, 4)
                        s2 = Math.Round(s2, 4)

                        orD1(0) = orU(0)
                        orD1(1) = s1 - s2 / 2
                        orD1(2) = orU(2)

                        If bksw = False Then
                            oru2 = myDoc.Utility.TranslateCoordinates(oru2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            orD1 = myDoc.Utility.TranslateCoordinates(orD1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            oru2(0) = Math.Round(oru2(0), 4)
                            oru2(1) = Math.Round(oru2(1), 4)
                            orD1(0) = Math.Round(orD1(0), 4)
                            orD1(1) = Math.Round(orD1(1), 4)
                        End If
                        dimObj5 = myDoc.ModelSpace.AddDimRotated(orD1, oru2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                        dimObj5.Layer = BemLayer
                        ptCol1.Add(dimObj5)
                    End If


                    ' The second end dimension mirrors the first. It uses row bLen - 1 and the top
                    ' inner edge oru1 instead of row 1 and oru2.
                    If dimList(bLen - 1)(10) >= 320 And dimList(bLen - 1)(10) <= 360 Or dimList(bLen - 1)(10) >= 0 And dimList(bLen - 1)(10) <= 40 Then
                        Dim bSRV_O As String
                        Dim slu As String
                        Dim sku As String

                        bSRV_O = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        slu = CStr(dimList(bLen - 1)(14))
                        slu = Replace(slu, ".", bSRV_O)
                        s1 = Convert.ToDouble(slu)

                        sku = CStr(dimList(bLen - 1)(2))
                        sku = Replace(sku, ".", bSRV_O)
                        s2 = Convert.ToDouble(sku)

                        s1 = Math.Round(s1, 4)
                        s2 = Math.Round(s2, 4)

                        orD2(0) = orU(0)
                        orD2(1) = s1 + (s2 / 2)
                        orD2(2) = orU(2)

                        If bksw = False Then
                            oru1 = myDoc.Utility.TranslateCoordinates(oru1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            orD2 = myDoc.Utility.TranslateCoordinates(orD2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            oru1(0) = Math.Round(oru1(0), 4)
                            oru1(1) = Math.Round(oru1(1), 4)
                            orD2(0) = Math.Round(orD2(0), 4)
                            orD2(1) = Math.Round(orD2(1), 4)
                        End If
                        ' This branch has no row-count test, so with exactly two rows a dimension
                        ' to row 0 is still added.
                        auDimObj2 = myDoc.ModelSpace.AddDimRotated(oru1, orD2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                        auDimObj2.Layer = BemLayer
                        ptCol1.Add(auDimObj2)
                    Else
                        Dim bSRV_O As String
                        Dim slu As String
                        Dim sku As String

                        bSRV_O = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                        slu = CStr(dimList(bLen - 1)(14))
                        slu = Replace(slu, ".", bSRV_O)
                        s1 = Convert.ToDouble(slu)

                        sku = CStr(dimList(bLen - 1)(2))
                        sku = Replace(sku, ".", bSRV_O)
                        s2 = Convert.ToDouble(sku)

                        s1 = Math.Round(s1, 4)
                        s2 = Math.Round(s2, 4)

                        orD2(0) = orU(0)
                        orD2(1) = s1 - (s2 / 2)
                        orD2(2) = orU(2)

                        If bksw = False Then
                            oru1 = myDoc.Utility.TranslateCoordinates(oru1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            orD2 = myDoc.Utility.TranslateCoordinates(orD2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                            oru1(0) = Math.Round(oru1(0), 4)
                            oru1(1) = Math.Round(oru1(1), 4)
                            orD2(0) = Math.Round(orD2(0), 4)
                            orD2(1) = Math.Round(orD2(1), 4)
                        End If
                        ' With exactly two rows, bLen - 1 is row 0, and this second end dimension
                        ' is left out.
                        If dimList.Count > 2 Then
                            auDimObj2 = myDoc.ModelSpace.AddDimRotated(oru1, orD2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                            auDimObj2.Layer = BemLayer
                            ptCol1.Add(auDimObj2)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End If

        ' A failure here shows the error text and stops the remaining dimensions. Everything
        ' already in ptCol1 is still grouped below.
        Try
            If bksw = False Then
                ' orU and ori_u stay in UCS up to this point because the chain points in the loops
                ' take their x from orU(0) and are translated on their own. Translating orU
                ' earlier would move those points twice.
                orU = myDoc.Utility.TranslateCoordinates(orU, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                ori_u = myDoc.Utility.TranslateCoordinates(ori_u, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                Basis = myDoc.Utility.TranslateCoordinates(Basis, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                orU(0) = Math.Round(orU(0), 4)
                orU(1) = Math.Round(orU(1), 4)
                ori_u(0) = Math.Round(ori_u(0), 4)
                ori_u(1) = Math.Round(ori_u(1), 4)
                Basis(0) = Math.Round(Basis(0), 4)
                Basis(1) = Math.Round(Basis(1), 4)
                ' In the list layout, the block above has already moved oru1 and oru2 to world.
                ' They are therefore translated here only for symbols outside the list.
                If Not arNotPosSymbols.Contains(SymbolNr) Then
                    oru1 = myDoc.Utility.TranslateCoordinates(oru1, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                    oru2 = myDoc.Utility.TranslateCoordinates(oru2, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                    oru1(0) = Math.Round(oru1(0), 4)
                    oru1(1) = Math.Round(oru1(1), 4)
                    oru2(0) = Math.Round(oru2(0), 4)
                    oru2(1) = Math.Round(oru2(1), 4)
                End If
            End If

            ' The overall height runs from bottom to top, with its line at Basis, the farthest out
            ' of all the lines.
            objdim3 = myDoc.ModelSpace.AddDimRotated(orU, ori_u, Basis, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
            objdim3.Layer = BemLayer
            ptCol1.Add(objdim3)

            ' The two end dimensions need at least two rows; with fewer, only the overall height
            ' is drawn.
            If dimList.Count >= 2 Then
                ' Continuing the list-layout numbers: orU(1) = 0 to oru2(1) = 2 reads 2, and
                ' oru1(1) = 105 to ori_u(1) = 108 reads 3. Both lie on the orTxt line with the
                ' chain, inside the overall line at Basis.
                dimObj1 = myDoc.ModelSpace.AddDimRotated(orU, oru2, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                dimObj1.Layer = BemLayer
                ptCol1.Add(dimObj1)

                auDimObj1 = myDoc.ModelSpace.AddDimRotated(oru1, ori_u, orTxt, CDbl(Trigo.DegToRad(90 + BKSWinkel)))
                auDimObj1.Layer = BemLayer
                ptCol1.Add(auDimObj1)
            End If
        Catch Ex As System.Exception
            ' Err.Description carries the caught exception's message. vbSystemModal shows the box
            ' as system modal until it is closed.
            MsgBox(Err.Description, vbSystemModal)
        End Try

        ' With nothing collected this gives a zero-length array. Only entries in ptCol1 reach the
        ' group.
        ReDim objAcDimGrp(ptCol1.Count - 1)
        For i As Integer = 0 To ptCol1.Count - 1
            objAcDimGrp(i) = ptCol1(i)
        Next
        ' AppendItems adds the collected dimensions to AcGrpSection, so the group must exist
        ' before this method runs. Update then refreshes the group in the drawing.
        AcGrpSection.AppendItems(objAcDimGrp)
        AcGrpSection.Update()

        ' BKSWinkel is overwritten here with its own value in radians. Every AddDimRotated above
        ' passes 90 + BKSWinkel through DegToRad, so all of them must run before this line.
        ' Anything that reads the field after this method gets radians, not degrees.
        BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End Sub

#End Region

End Class
