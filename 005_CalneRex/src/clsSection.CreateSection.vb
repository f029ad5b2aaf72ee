' CreateSection places one section block per element of Objlist into the open ZWCAD drawing and
' can add dimensions afterwards. It first creates a drawing group named from a counter kept in the
' USERi1 system variable. It then puts the elements whose Pa8 code is 20 or 30 into ObjDimList,
' ordered by their coordinate at index 13 or 14 depending on SL. For each element, glass types go
' to Glassinsert in ObjGlassList order. Every other element loads its drawing's parameters,
' derives an insertion point, a rotation and two mirror factors, and calls InsertBlockSection. Px,
' bwd, d22 and bData are shared class state that changes during the loop and is read at the end.
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections
Imports System.Math
Imports System.Globalization
Imports ZWCAD


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each Objlist entry is an indexed array: (1) holds a type string whose first two characters
    ''' are tested, (2) is halved in the oblique offset, (5) names the block drawing, (10) is an
    ''' angle in degrees, and (13) and (14) are coordinates. IpBlock is added to those coordinates,
    ''' GIpBlock is only handed to Glassinsert, and Px may be rewritten in place.
    ''' </summary>
    Private Sub CreateSection(ByVal Objlist As ArrayList, ByVal Px() As Double, ByVal IpBlock() As Double, ByVal GIpBlock() As Double)
        Dim last As Integer
        Dim wi As Double
        Dim xv, yv As Double
        Dim BLKINSI As Double = 0
        Dim sprache As String

        Dim pa(2) As Double
        Dim tvh, tvh1 As Double

        Dim tpx As Double = 0
        Dim sin_ As Double = 0

        Try
            ' GetVariable returns an Object, so the increment is late bound under Option Strict
            ' Off. The group is named from the old counter value, while the variable is raised for
            ' the next call.
            Dim i4 As Object = myDoc.GetVariable("USERi1")
            myDoc.SetVariable("USERi1", i4 + 1)
            ' The name is "SE", the counter, an underscore and a two-digit year-to-second
            ' timestamp. If any step fails, the message box shows the error, AcGrpSection keeps
            ' whatever it held before, and the method carries on.
            AcGrpSection = myDoc.Groups.Add("SE" & i4 & "_" & Format(Now(), "yyMMddHHmmss").ToString)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal + MsgBoxStyle.OkOnly)
        End Try

        Call getparam(last, Px)
        Dim PX1Liste As New ArrayList
        Dim PX2Liste As New ArrayList
        Dim ObjDimListLocal As New ArrayList
        Dim PX1 As Double = 0
        Dim PX2 As Double = 0
        Dim cntAllDim As Integer = 0
        Sprache = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator


        ' Pa8 is indexed with the same position as Objlist, so it needs at least as many entries.
        ' Its values are compared with numbers here and with strings below, and Option Strict Off
        ' coerces both comparisons.
        For l = 0 To Objlist.Count - 1

            If Pa8(l) = 30 Or Pa8(l) = 20 Then
                ' Only elements coded 20 or 30 are gathered, with their index 13 and 14
                ' coordinates, as candidates for the dimension order.
                PX1 = Objlist(l)(13)
                PX2 = Objlist(l)(14)
                PX1Liste.Add(PX1)
                PX2Liste.Add(PX2)
                ObjDimListLocal.Add(Objlist(l))
                cntAllDim = cntAllDim + 1
            End If

        Next

        ' Each list is sorted on its own, so its positions no longer line up with ObjDimListLocal.
        ' The loops below find the elements again by matching the coordinate value. Elements that
        ' share a coordinate are each added only once.
        PX1Liste.Sort()
        PX2Liste.Sort()
        ' sect is set only by the loop that follows. Its inner test does not depend on l, so sect
        ' ends True when Pa8 holds at least one "90", "91" or "10" and its first and last entries
        ' differ. Example: "20","90","30" gives True, and "20","90","20" leaves it False.
        sect = False

        For l = 0 To Pa8.Count - 1
            If Pa8(l) = "90" Or Pa8(l) = "91" Or Pa8(l) = "10" Then
                If Pa8(0) <> Pa8(Pa8.Count - 1) Then
                    sect = True
                End If
            End If
        Next

        ' ObjDimList is a shared list and is rebuilt from scratch on every call.
        ObjDimList.Clear()
        If SL Then
            ' For each sorted value, every local element is scanned and added in sorted order.
            ' Example: elements A, B, C with coordinates 300, 100, 100 sort to 100, 100, 300. The
            ' first pass adds B and C, the second adds nothing, and the third adds A, so the
            ' result is B, C, A. Contains compares the element arrays by reference.
            For k As Integer = 0 To cntAllDim - 1

                For g As Integer = 0 To PX1Liste.Count - 1
                    If ObjDimListLocal.Item(g)(13) = PX1Liste(k) And Not ObjDimList.Contains(ObjDimListLocal.Item(g)) Then
                        ObjDimList.Add(ObjDimListLocal.Item(g))
                    End If
                Next
            Next
        Else
            For k As Integer = 0 To cntAllDim - 1
                ' In this branch the order comes from the index 14 coordinate instead of index 13.
                ' The matching works in the same way.
                For g As Integer = 0 To PX2Liste.Count - 1

                    If ObjDimListLocal.Item(g)(14) = PX2Liste.Item(k) And Not ObjDimList.Contains(ObjDimListLocal.Item(g)) Then
                        ObjDimList.Add(ObjDimListLocal.Item(g))


                    End If


                Next

            Next
        End If


        ' J only advances on glass elements, so ObjGlassList must hold the glass entries in the
        ' same order they appear in Objlist.
        Dim J As Integer = 0

        'Bemaßungen der Hoe
        For i As Integer = 0 To Objlist.Count - 1

            ' bData is a class field, so after the loop it still holds the last element, and the
            ' dimension step and the final test read it.
            bData = Objlist(i)
            last = bData.Length - 1


            ' The type string at index 1 needs at least two characters. Its first two are joined
            ' and compared with "GL".
            If bData(1)(0) & bData(1)(1) = "GL" Then

                Call Glassinsert(ObjGlassList.Item(J), Px, GIpBlock)


                J = J + 1
            Else
                Dim Pfe, tcpfe, ax6, ax7, ax8, ax9, ax11, ax12 As Double
                Dim DrawingIDP As Integer

                ' The drawing list lookup is keyed by the file name, and the first row of its
                ' first table is read. A lookup with no rows makes Rows(0) throw, and the loop has
                ' no handler for that.
                DrawingName = bData(5) & ".dwg"

                m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
                DrawingIDP = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP")

                ' fill_parameters fills m_str_Parameters, and only row 0 is read. Columns 4, 5 and
                ' 8 become LFT16_, LFT17_ and LFT18_. Columns 17, 18, 21 and 22 become LFT16Val,
                ' LFT17Val, LFT18Str and LFT19Val. So names with and without the trailing
                ' underscore come from different columns.
                Call fill_parameters()

                Dim Str64, Str65, Str82 As String

                Str64 = m_str_Parameters(0, 4) 'OLF
                Str65 = m_str_Parameters(0, 5) 'WID
                Str82 = m_str_Parameters(0, 8) 'LFT19

                Dim LFT16, LFT17, LFT18, LFT19 As String
                LFT16 = m_str_Parameters(0, 17) ' LFT16
                LFT17 = m_str_Parameters(0, 18) ' LFT17
                LFT18 = m_str_Parameters(0, 21) ' LFT18
                LFT19 = m_str_Parameters(0, 22) ' LFT19

                Dim LFT16_, LFT17_ As Double
                LFT16_ = 0
                LFT17_ = 0
                Dim LFT18_ As Integer
                LFT18_ = 0
                Dim LFT16Val As Double = 0
                Dim LFT17Val As Double = 0
                Dim LFT18Str As String = ""
                Dim LFT19Val As Double = 0

                If Str64 <> "" Then
                    LFT16_ = Convert.ToDouble(Str64)
                End If
                If Str65 <> "" Then
                    LFT17_ = Convert.ToDouble(Str65)
                End If
                If Str82 <> "" Then
                    LFT18_ = Convert.ToInt32(Str82)
                End If
                If LFT16 <> "" Then
                    LFT16Val = Convert.ToDouble(LFT16)
                End If
                If LFT17 <> "" Then
                    LFT17Val = Convert.ToDouble(LFT17)
                End If
                If LFT18 <> "" Then
                    LFT18Str = Convert.ToString(LFT18)
                End If
                If LFT19 <> "" Then
                    LFT19Val = Convert.ToDouble(LFT19)
                End If

                ' d22 is only ever set True here, so once any element has a nonzero LFT19Val it
                ' stays True for all later elements.
                If LFT19Val <> 0 Then
                    d22 = True
                End If

                ' An element is only inserted when its LFT18_ code is in this list. Elements with
                ' any other code pass through the loop without a block.
                Dim TD_ar() As Integer = {0, 10, 11, 20, 21, 30, 32, 33, 41, 51, 80, 90, 91}
                Call GetAtt()
                Dim MBAPX(2) As Double
                ' Unless bksw is set, Px is turned from world to UCS once, while bwd is 1, and kept
                ' in Px, as Glassinsert and Dimensions keep it, so later elements take it as it
                ' is. bwd rises on every non-glass element. MBAPX is declared inside the loop and
                ' is rebuilt on each pass.
                If bwd = 1 And Not bksw Then
                    MBAPX = myDoc.Utility.TranslateCoordinates(Px, ZcCoordinateSystem.zcWorld, ZcCoordinateSystem.zcUCS, 0)
                    MBAPX(0) = System.Math.Round(MBAPX(0), 4)
                    MBAPX(1) = System.Math.Round(MBAPX(1), 4)
                    Px(0) = MBAPX(0)
                    Px(1) = MBAPX(1)
                Else
                    MBAPX(0) = System.Math.Round(Px(0), 4)
                    MBAPX(1) = System.Math.Round(Px(1), 4)
                End If

                ' Ri folds SL and SLDirections into one number. With SL True it is 0 or 1, and
                ' with SL False it is 2 or 3. Example: SL False and SLDirections True gives 2.
                ' Each orientation branch below therefore only sees its own two values.
                bwd = bwd + 1
                Dim Ri As Integer = 0
                If SL And SLDirections Then Ri = 0
                If SL And Not SLDirections Then Ri = 1
                If Not SL And SLDirections Then Ri = 2
                If Not SL And Not SLDirections Then Ri = 3


                If SL Then
                    ' And binds tighter than Or, so each pair of bounds forms one range. Together
                    ' they accept angles within 5 degrees of 0, 90, 180 or 270, with 360 included.
                    If bData(10) >= 265 And bData(10) <= 275 _
                    Or bData(10) >= 355 And bData(10) <= 360 _
                    Or bData(10) >= 0 And bData(10) <= 5 _
                    Or bData(10) >= 85 And bData(10) <= 95 _
                    Or bData(10) >= 175 And bData(10) <= 185 Then
                        ' For a near-axis angle, x comes from the element's index 13 coordinate
                        ' plus the block offset, and y comes from the shared Px.
                        pa(0) = Convert.ToDouble(bData(13)) + IpBlock(0)
                        pa(1) = Px(1)
                        pa(2) = 0
                        pa(0) = System.Math.Round(pa(0), 4)
                        pa(1) = System.Math.Round(pa(1), 4)
                        tvh = bData(10)
                        ' The rotation is the element angle minus 0, 180, 90 or 270, chosen by the
                        ' first group that BlkIns or BlkIns2 falls in. Example: angle 182 with
                        ' BlkIns 3 gives wi = 2. If neither value is in 1 to 8, wi keeps its value
                        ' from the previous element.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
                            wi = (tvh)
                        ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                            tvh = tvh - 180
                            wi = (tvh)
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
                            tvh = tvh - 90
                            wi = (tvh)
                        Else
                            If BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                                tvh = tvh - 270
                                wi = (tvh)
                            End If
                        End If

                    Else

                        ' Oblique elements are placed unrotated. The near-axis test has already
                        ' excluded angles near 0 and 180, where Cos(90 - angle) would be zero.
                        tvh1 = bData(10)
                        wi = 0
                        tvh1 = 90 - tvh1
                        tvh1 = Trigo.DegToRad(tvh1)

                        ' Example: angle 45 gives tvh1 = 45 degrees. With Pfe = 100 and bData(2) =
                        ' 50, ax8 = 100 and ax9 = 50 / 2 / 0.7071 ≈ 35.36, so x moves by about
                        ' 64.64 before ax6 is subtracted.
                        Pfe = SP1(1) - bData(14)
                        ax8 = Pfe * Tan(tvh1)
                        ax9 = bData(2) / 2 / Cos(tvh1)
                        'ueberhang
                        ax7 = MBAPX(1)
                        ax6 = 0
                        ' The parentheses tie the code 20 only to T, LO and R. The other listed
                        ' codes apply with any LFT18_. ax6 is then half LFT16_ plus LFT19Val.
                        If (LFT18Str = "T" And LFT18_ = "20") Or (LFT18Str = "LO" And LFT18_ = "20") Or (LFT18Str = "R" And LFT18_ = "20") Or LFT18Str = "L" Or LFT18Str = "U" Or LFT18Str = "UO" Or LFT18Str = "Z" Or LFT18Str = "HS" Or LFT18Str = "US" Or LFT18Str = "ZH" Or LFT18Str = "LX" Then
                            ax6 = (LFT16_ / 2) + LFT19Val
                        End If


                        ' Centring moves y by half LFT17_, down for Ri 0 and up for Ri 1. When the
                        ' box is unchecked, the versatz offsets further down take over this shift.
                        If CheckBox_zentrieren.Checked Then
                            If Ri = 0 Then
                                ax7 = ax7 - (LFT17_ / 2)
                            ElseIf Ri = 1 Then
                                ax7 = ax7 + (LFT17_ / 2)
                            End If
                        Else
                            ax7 = ax7
                        End If


                        If Ri = 1 Then
                        End If

                        ' The oblique x is the index 13 coordinate plus the projection difference,
                        ' minus ax6. The y is the possibly centred UCS value of Px.
                        pa(0) = Convert.ToDouble(bData(13)) + (ax8 - ax9) - ax6
                        pa(1) = ax7
                        pa(2) = 0
                        pa(0) = System.Math.Round(pa(0), 4)
                        pa(1) = System.Math.Round(pa(1), 4)

                    End If

                    ' xv and yv are mirror factors of ±1, passed to InsertBlockSection in the
                    ' order yv, xv. In each table the first matching test wins, and BlkIns is
                    ' checked before BlkIns2.
                    If TD_ar.Contains(LFT18_) Then

                        If Ri = 0 Then
                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 _
                            Or BlkIns2 = 2 Or BlkIns2 = 3 Then

                                xv = 1
                                yv = -1
                            ElseIf BlkIns2 = 5 Or BlkIns2 = 8 Then
                                xv = -1
                                yv = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                xv = -1
                                yv = 1
                            Else
                                xv = 1
                                yv = 1
                            End If

                        ElseIf Ri = 1 Then
                            If BlkIns = 1 Or BlkIns = 4 _
                            Or BlkIns2 = 2 Or BlkIns2 = 3 Then
                                xv = 1
                                yv = 1
                            ElseIf BlkIns = 5 Or BlkIns = 8 Then
                                xv = -1
                                yv = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                xv = 1
                                yv = 1
                            ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 _
                            Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                                xv = 1
                                yv = -1
                            Else
                                xv = -1
                                yv = 1
                            End If
                        End If

                        Dim verwölbt As Boolean = False

                        ' verwölbt is True when either BlkIns or BlkIns2 is in 5 to 8, and it
                        ' selects the alternative dim1 formulas.
                        If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            verwölbt = True
                        End If

                        Dim dim1 As Double = 0
                        Dim dim2 As Double = 0
                        Dim neg As Boolean = True
                        Dim ver As Double
                        Dim veralt As Double
                        If LFT16Val <> 0 And LFT17Val <> 0 And LFT18Str = "Z" Then
                            ' And binds tighter than Or, so this reads Ri = 0 Or (Ri = 1 And
                            ' verwölbt). The same grouping applies to the like tests further down.
                            If Ri = 0 Or Ri = 1 And verwölbt Then
                                'zuschnittshöhe
                                ver = LFT16Val + LFT17Val
                                ' Example: LFT16_ = 60, LFT16Val = 20 and LFT17Val = 10 give ver =
                                ' 30 and dim1 = (60 - 30) / 2 = 15.
                                dim1 = (LFT16_ - ver) / 2
                            ElseIf Ri = 1 Then
                                veralt = LFT16Val + LFT17Val
                                dim1 = (veralt - LFT16_) / 2
                            End If
                        End If

                        ' By precedence, T and R count only with code 20, HS only with 20, 30 or
                        ' 80, and the rest with any code. Setting neg False later lets the Ri 1
                        ' table replace dim1 with its negative form. Example: LFT19Val = 5 and
                        ' LFT16_ = 60 give dim1 = 35.
                        If LFT18Str = "T" And LFT18_ = "20" Or LFT18Str = "L" Or LFT18Str = "U" Or LFT18Str = "R" And LFT18_ = "20" Or LFT18Str = "UO" Or LFT18Str = "LO" Or LFT18Str = "HS" And LFT18_ = "20" Or LFT18Str = "HS" And LFT18_ = "30" Or LFT18Str = "HS" And LFT18_ = "80" Or LFT18Str = "US" Or LFT18Str = "ZH" Then
                            neg = False
                            If Ri = 0 Or Ri = 1 And verwölbt Then
                                dim1 = LFT19Val + (LFT16_ / 2)
                            End If
                        ElseIf LFT18Str = "HS" And LFT18_ = "21" And Ri = 1 Then
                            If Not verwölbt Then
                                dim1 = LFT19Val - (LFT16_ / 2)
                            Else
                                dim1 = (LFT16_ / 2) - LFT19Val
                            End If
                        ElseIf LFT18Str = "LX" And LFT18_ = "20" Then
                            If Not verwölbt And Ri = 1 Then
                                dim1 = dim1 - LFT19Val - (LFT16_ / 2) + LFT17Val
                            Else
                                dim1 = dim1 + (LFT16_ / 2) + LFT19Val - LFT17Val
                            End If
                        ElseIf LFT18Str = "HS" And LFT18_ = "21" And Ri = 0 Then
                            dim1 = (LFT16_ / 2) - LFT19Val
                        ElseIf LFT18Str = "LX" And LFT18_ = "30" Then
                            If Not verwölbt And Not SLDirections Then
                                dim1 = LFT17Val - (LFT16_ / 2)
                            Else
                                dim1 = 5
                            End If
                        End If
                        ' This replaces any dim1 from the "Z" test above. Example: LFT16_ = 60,
                        ' LFT16Val = 20 and LFT19Val = 5 give 30 - 20 + 5 = 15 for Ri 0.
                        If LFT18Str = "Z" And LFT18_ = "20" Then
                            If Ri = 0 Or Ri = 1 And verwölbt Then
                                dim1 = LFT19Val
                                dim1 = LFT16_ / 2 - LFT16Val + LFT19Val
                            ElseIf Ri = 1 Then
                                dim1 = LFT16Val - LFT19Val - (LFT16_ / 2)
                            End If
                        End If


                        ' dim2 becomes LFT17_ for BlkIns2 5 to 8 and for the VKT 30, VKT 10 and F
                        ' 0 codes. The tables below can still replace it.
                        If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            dim2 = LFT17_
                        End If
                        If LFT18Str = "VKT" And LFT18_ = "30" Or LFT18Str = "VKT" And LFT18_ = "10" Or LFT18Str = "F" And LFT18_ = "0" Then
                            dim2 = LFT17_
                        End If

                        Dim versatzX As Double = 0
                        Dim versatzY As Double = 0

                        ' Without centring, Ri 0 shifts by plus half of LFT16_ and LFT17_, and Ri
                        ' 1 by minus half.
                        If Not CheckBox_zentrieren.Checked Then
                            If Ri = 0 Then
                                versatzX = LFT16_ / 2
                                versatzY = LFT17_ / 2
                            ElseIf Ri = 1 Then
                                versatzX = -(LFT16_ / 2)
                                versatzY = -(LFT17_ / 2)
                            End If
                        End If

                        ' Angles from 230 to 310, from 320 to 360, and from 0 to 40 use the BlkIns
                        ' table. Any other angle, for example 100 or 315, uses the BlkIns2 table.
                        If bData(10) >= 230 And bData(10) <= 310 _
                        Or bData(10) >= 320 And bData(10) <= 360 _
                         Or bData(10) >= 0 And bData(10) <= 40 Then
                            If Ri = 0 Then

                            ElseIf Ri = 1 Then

                                ' For Ri 1 and BlkIns 1 to 4, neg False forces dim1 to -(LFT19Val
                                ' + LFT16_/2). For BlkIns 5 to 8, dim2 is set to ±LFT17_ whatever
                                ' it held before.
                                If BlkIns = 1 Or BlkIns = 2 _
                                Or BlkIns = 3 Or BlkIns = 4 Then

                                    If Not neg Then
                                        dim1 = -(LFT19Val + (LFT16_ / 2))

                                    End If

                                ElseIf BlkIns = 5 Or BlkIns = 6 Then
                                    dim2 = LFT17_
                                ElseIf BlkIns = 7 Or BlkIns = 8 Then
                                    dim2 = -LFT17_
                                End If

                            End If

                            ' BlkIns 1 to 4 move y by dim1 and the half-width offset, and 3 and 4
                            ' also add LFT17_ to x. Example for BlkIns 5: pa = (100, 50), LFT16_ =
                            ' 60, LFT17_ = 40, dim1 = 15, dim2 = 0 and versatzY = 20 give (100 +
                            ' 30 - 15, 50 + 20 + 20) = (115, 90). Any other BlkIns leaves pa
                            ' unchanged.
                            If BlkIns = 1 Then
                                pa(1) = pa(1) - dim1 + versatzX
                            ElseIf BlkIns = 2 Then
                                pa(1) = pa(1) + dim1 + versatzX
                            ElseIf BlkIns = 3 Then
                                pa(1) = pa(1) - dim1 + versatzX
                                pa(0) = pa(0) + LFT17_
                            ElseIf BlkIns = 4 Then
                                pa(1) = pa(1) + dim1 + versatzX

                                pa(0) = pa(0) + LFT17_
                            ElseIf BlkIns = 5 Then
                                pa(0) = pa(0) + LFT16_ / 2 - dim1
                                pa(1) = pa(1) + LFT17_ / 2 - dim2 + versatzY
                            ElseIf BlkIns = 6 Then
                                pa(0) = pa(0) + LFT16_ / 2 + dim1
                                pa(1) = pa(1) + LFT17_ / 2 - dim2 + versatzY
                            ElseIf BlkIns = 7 Then
                                pa(0) = pa(0) + LFT16_ / 2 - dim1
                                pa(1) = pa(1) - LFT17_ / 2 - dim2 + versatzY
                            ElseIf BlkIns = 8 Then
                                pa(0) = pa(0) + LFT16_ / 2 + dim1
                                pa(1) = pa(1) - LFT17_ / 2 - dim2 + versatzY
                            End If
                        Else
                            If Ri = 0 Then

                            ElseIf Ri = 1 Then
                                ' For Ri 1 and BlkIns2 5 to 8, dim2 is reset to 0. This undoes the
                                ' LFT17_ that was set above for those same values.
                                If BlkIns2 = 1 Or BlkIns2 = 2 _
                                Or BlkIns2 = 3 Or BlkIns2 = 4 Then

                                    If Not neg Then
                                        dim1 = -(LFT19Val + (LFT16_ / 2))

                                    End If
                                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then
                                    dim2 = 0
                                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then
                                    dim2 = 0
                                End If
                            End If

                            ' This table uses the opposite signs to the BlkIns table: it subtracts
                            ' LFT17_ and half LFT16_ where that table adds them.
                            If BlkIns2 = 1 Then
                                pa(1) = pa(1) - dim1 + versatzX
                            ElseIf BlkIns2 = 2 Then
                                pa(1) = pa(1) + dim1 + versatzX
                            ElseIf BlkIns2 = 3 Then
                                pa(1) = pa(1) - dim1 + versatzX
                                pa(0) = pa(0) - LFT17_
                            ElseIf BlkIns2 = 4 Then
                                pa(1) = pa(1) + dim1 + versatzX
                                pa(0) = pa(0) - LFT17_
                            ElseIf BlkIns2 = 5 Then
                                pa(0) = pa(0) - LFT16_ / 2 + dim1
                                pa(1) = pa(1) - LFT17_ / 2 + dim2 + versatzY
                            ElseIf BlkIns2 = 6 Then
                                pa(0) = pa(0) - LFT16_ / 2 - dim1
                                pa(1) = pa(1) - LFT17_ / 2 + dim2 + versatzY
                            ElseIf BlkIns2 = 7 Then
                                pa(0) = pa(0) - LFT16_ / 2 + dim1
                                pa(1) = pa(1) + LFT17_ / 2 - dim2 + versatzY
                            ElseIf BlkIns2 = 8 Then
                                pa(0) = pa(0) - LFT16_ / 2 - dim1
                                pa(1) = pa(1) + LFT17_ / 2 - dim2 + versatzY
                            End If
                        End If

                        ' pa was built in UCS terms from the converted Px, so it goes back to
                        ' world coordinates before insertion. When bksw is set, neither conversion
                        ' happens.
                        If Not (bksw) Then
                            pa = myDoc.Utility.TranslateCoordinates(pa, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        End If

                        InsertBlockSection(DrawingName, pa, wi, yv, xv)

                    End If

                Else

                End If
                'Senkrecht

                If Not SL Then
                    ' In this orientation x comes from Px and y from the index 14 coordinate plus
                    ' the block offset. The rotation rule matches the SL branch.
                    If bData(10) >= 265 And bData(10) <= 275 _
                    Or bData(10) >= 355 And bData(10) <= 360 _
                    Or bData(10) >= 0 And bData(10) <= 5 _
                    Or bData(10) >= 85 And bData(10) <= 95 _
                    Or bData(10) >= 175 And bData(10) <= 185 Then

                        pa(0) = Px(0)
                        pa(1) = Convert.ToDouble(bData(14)) + IpBlock(1)
                        pa(2) = 0
                        pa(0) = System.Math.Round(pa(0), 4)
                        pa(1) = System.Math.Round(pa(1), 4)
                        tvh = bData(10)
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
                            wi = (tvh)
                        ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                            tvh = tvh - 180
                            wi = (tvh)
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
                            tvh = tvh - 90
                            wi = (tvh)
                        Else
                            If BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                                tvh = tvh - 270
                                wi = (tvh)
                            End If
                        End If

                    Else
                        ' Oblique elements here are rotated 90. The near-axis test has already
                        ' excluded angles near 90 and 270, where Cos(180 - angle) would be zero.
                        tvh1 = bData(10)
                        wi = 90
                        tvh1 = 180 - tvh1
                        tvh1 = Trigo.DegToRad(tvh1)
                        tcpfe = SP1(0) - bData(13)
                        ' t - 2t negates a negative distance, so tcpfe becomes its absolute value.
                        ' Example: -30 - (-60) = 30.
                        If tcpfe < 0 Then
                            tcpfe = tcpfe - (2 * tcpfe)
                        End If
                        ax8 = tcpfe * Tan(tvh1)
                        ax9 = bData(2) / 2 / Cos(tvh1)
                        'ueberhang
                        ax12 = MBAPX(0)
                        ax11 = 0
                        If (LFT18Str = "T" And LFT18_ = "20") Or (LFT18Str = "LO" And LFT18_ = "20") Or (LFT18Str = "R" And LFT18_ = "20") Or LFT18Str = "L" Or LFT18Str = "U" Or LFT18Str = "UO" Or LFT18Str = "Z" Or LFT18Str = "HS" Or LFT18Str = "US" Or LFT18Str = "ZH" Or LFT18Str = "LX" Then
                            ax11 = (LFT16_ / 2) + LFT19Val
                        End If
                        If CheckBox_zentrieren.Checked Then
                            If Ri = 2 Then
                                ax12 = ax12 - (LFT17_ / 2)
                            ElseIf Ri = 3 Then
                                ax12 = ax12 + (LFT17_ / 2)
                            End If
                        Else
                            ax12 = ax12
                        End If
                        pa(0) = ax12
                        ' Unlike the SL branch, both projection terms and the overhang are
                        ' subtracted from the index 14 coordinate.
                        pa(1) = Convert.ToDouble(bData(14)) + (-ax8 + -ax9) - ax11
                        pa(2) = 0

                        pa(0) = System.Math.Round(pa(0), 4)
                        pa(1) = System.Math.Round(pa(1), 4)
                    End If

                    ' In this branch Ri is 2 or 3. Ri 3 uses the same mirror table as Ri 0, and Ri
                    ' 2 uses the same table as Ri 1.
                    If TD_ar.Contains(LFT18_) Then
                        If Ri = 3 Then
                            If BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 _
                            Or BlkIns2 = 2 Or BlkIns2 = 3 Then

                                xv = 1
                                yv = -1
                            ElseIf BlkIns2 = 5 Or BlkIns2 = 8 Then
                                xv = -1
                                yv = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                xv = -1
                                yv = 1
                            Else
                                xv = 1
                                yv = 1
                            End If
                        ElseIf Ri = 2 Then
                            If BlkIns = 1 Or BlkIns = 4 _
                            Or BlkIns2 = 2 Or BlkIns2 = 3 Then
                                xv = 1
                                yv = 1
                            ElseIf BlkIns = 5 Or BlkIns = 8 Then
                                xv = -1
                                yv = -1
                            ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                                xv = 1
                                yv = 1
                            ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 _
                            Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                                xv = 1
                                yv = -1
                            Else
                                xv = -1
                                yv = 1
                            End If
                        End If

                        Dim verwölbt As Boolean = False

                        If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
                            verwölbt = True
                        End If

                        Dim dim1 As Double = 0
                        Dim dim2 As Double = 0
                        Dim neg As Boolean = True

                        ' Ri 3, or Ri 2 with verwölbt, gives LFT16_/2 - LFT16Val + LFT19Val. Ri 2
                        ' without verwölbt gives LFT16Val - LFT16_/2. Example: 60, 20, 5 give 15
                        ' and -10.
                        If LFT16Val <> 0 And LFT17Val <> 0 And LFT18Str = "Z" Then

                            If Ri = 3 Or Ri = 2 And verwölbt Then
                                'zuschnittshöhe
                                Dim ver As Double
                                ver = LFT16Val + LFT17Val
                                dim1 = LFT16_ / 2 - LFT16Val + LFT19Val
                            ElseIf Ri = 1 Then
                                Dim veralt As Double
                                veralt = LFT16Val + LFT17Val
                                dim1 = (veralt - LFT16_) / 2
                            ElseIf Ri = 2 And Not verwölbt Then
                                Dim veralt As Double
                                veralt = LFT16Val + LFT17Val
                                dim1 = LFT16Val - (LFT16_ / 2)
                            End If
                        End If


                        ' The code set matches the SL branch. Ri 2 without verwölbt takes the
                        ' negative value at once, instead of relying on the later override.
                        If LFT18Str = "T" And LFT18_ = "20" Or LFT18Str = "L" Or LFT18Str = "U" Or LFT18Str = "R" And LFT18_ = "20" Or LFT18Str = "UO" Or LFT18Str = "LO" Or LFT18Str = "HS" And LFT18_ = "20" Or LFT18Str = "HS" And LFT18_ = "30" Or LFT18Str = "HS" And LFT18_ = "80" Or LFT18Str = "US" Or LFT18Str = "ZH" Then
                            neg = False
                            If Ri = 3 Or Ri = 2 And verwölbt Then
                                dim1 = LFT19Val + (LFT16_ / 2)
                            ElseIf Ri = 2 And Not verwölbt Then
                                dim1 = -(LFT19Val + (LFT16_ / 2))
                            End If
                        ElseIf LFT18Str = "LX" And LFT18_ = "20" Or LFT18Str = "HS" And LFT18_ = "21" Then

                            If Not verwölbt And Not (Ri = 3) Then
                                dim1 = dim1 - LFT19Val - (LFT16_ / 2) + LFT17Val
                            Else
                                dim1 = dim1 + (LFT16_ / 2) + LFT19Val - LFT17Val
                            End If
                        ElseIf LFT18Str = "LX" And LFT18_ = "30" Then
                            If Not verwölbt And Not (Ri = 3) Then
                                dim1 = LFT17Val - (LFT16_ / 2)
                            Else
                                dim1 = (LFT16_ / 2) - LFT17Val
                            End If
                        End If
                        If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then


                        End If
                        If LFT18Str = "VKT" And LFT18_ = "30" Or LFT18Str = "VKT" And LFT18_ = "10" Or LFT18Str = "F" And LFT18_ = "0" Then


                        End If


                        Dim versatzX As Double = 0
                        Dim versatzY As Double = 0


                        If Not CheckBox_zentrieren.Checked Then
                            If Ri = 2 Then
                                versatzX = LFT16_ / 2
                                versatzY = LFT17_ / 2
                            ElseIf Ri = 3 Then
                                versatzX = -(LFT16_ / 2)
                                versatzY = -(LFT17_ / 2)
                            End If
                        End If


                        ' sondervers = 2·LFT17_ for Ri 2 only. The BlkIns table applies it in full
                        ' and the BlkIns2 table applies half of it. Example: LFT17_ = 40 and
                        ' BlkIns 5 move x by -20 - dim2 + versatzY + 80.
                        Dim sondervers As Double = 0
                        If Ri = 2 Then
                            sondervers = 2 * (LFT17_)
                        End If

                        ' The angle ranges match the SL branch. In this orientation dim2 changes
                        ' only in the Ri 2 case of the table that follows.
                        If bData(10) >= 230 And bData(10) <= 310 _
                        Or bData(10) >= 320 And bData(10) <= 360 _
                         Or bData(10) >= 0 And bData(10) <= 40 Then
                            If Ri = 3 Then

                            ElseIf Ri = 2 Then
                                If BlkIns = 1 Or BlkIns = 2 _
                                Or BlkIns = 3 Or BlkIns = 4 Then

                                    If Not neg Then
                                        dim1 = -(LFT19Val + (LFT16_ / 2))

                                    End If

                                ElseIf BlkIns = 5 Or BlkIns = 6 Then
                                    dim2 = LFT17_
                                ElseIf BlkIns = 7 Or BlkIns = 8 Then
                                    dim2 = -LFT17_
                                End If

                            End If

                            ' The axes swap roles compared with the SL branch: dim1 and the
                            ' half-width offset move x, and LFT17_ moves y.
                            If BlkIns = 1 Then
                                pa(0) = pa(0) + dim1 + versatzX
                            ElseIf BlkIns = 2 Then
                                pa(0) = pa(0) - dim1 + versatzX
                            ElseIf BlkIns = 3 Then
                                pa(1) = pa(1) + LFT17_
                                pa(0) = pa(0) + dim1 + versatzX
                            ElseIf BlkIns = 4 Then
                                pa(1) = pa(1) + LFT17_
                                pa(0) = pa(0) - dim1 + versatzX
                            ElseIf BlkIns = 5 Then
                                pa(1) = pa(1) + LFT16_ / 2 - dim1
                                pa(0) = pa(0) - LFT17_ / 2 - dim2 + versatzY + sondervers
                            ElseIf BlkIns = 6 Then
                                pa(1) = pa(1) + LFT16_ / 2 + dim1
                                pa(0) = pa(0) - LFT17_ / 2 - dim2 + versatzY + sondervers
                            ElseIf BlkIns = 7 Then
                                pa(1) = pa(1) + LFT16_ / 2 - dim1
                                pa(0) = pa(0) + LFT17_ / 2 - dim2 + versatzY - sondervers
                            ElseIf BlkIns = 8 Then
                                pa(1) = pa(1) + LFT16_ / 2 + dim1
                                pa(0) = pa(0) + LFT17_ / 2 - dim2 + versatzY - sondervers
                            End If
                        Else
                            If Ri = 2 Then

                                If BlkIns2 = 1 Or BlkIns2 = 2 _
                                Or BlkIns2 = 3 Or BlkIns2 = 4 Then

                                    If Not neg Then
                                        dim1 = -(LFT19Val + (LFT16_ / 2))

                                    End If
                                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then
                                    dim2 = 0
                                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then
                                    dim2 = 0
                                End If

                            End If

                            ' For BlkIns2 5 and 6 with Ri 2, x moves by -LFT17_/2 + LFT17_ =
                            ' +LFT17_/2 before versatzY. For 7 and 8 it moves by -LFT17_/2.
                            If BlkIns2 = 1 Then
                                pa(1) = pa(1)
                                pa(0) = pa(0) + dim1 + versatzX
                            ElseIf BlkIns2 = 2 Then
                                pa(1) = pa(1)
                                pa(0) = pa(0) - dim1 + versatzX
                            ElseIf BlkIns2 = 3 Then
                                pa(1) = pa(1) - LFT17_
                                pa(0) = pa(0) + dim1 + versatzX
                            ElseIf BlkIns2 = 4 Then
                                pa(1) = pa(1) - LFT17_
                                pa(0) = pa(0) - dim1 + versatzX

                            ElseIf BlkIns2 = 5 Then
                                pa(0) = pa(0) - LFT17_ / 2 + sondervers / 2 + versatzY
                                pa(1) = pa(1) - LFT16_ / 2 + dim2 + dim1
                            ElseIf BlkIns2 = 6 Then
                                pa(0) = pa(0) - LFT17_ / 2 + sondervers / 2 + versatzY
                                pa(1) = pa(1) - LFT16_ / 2 + dim2 - dim1
                            ElseIf BlkIns2 = 7 Then
                                pa(0) = pa(0) + LFT17_ / 2 - sondervers / 2 + versatzY
                                pa(1) = pa(1) - LFT16_ / 2 - dim2 + dim1
                            ElseIf BlkIns2 = 8 Then
                                pa(0) = pa(0) + LFT17_ / 2 - sondervers / 2 + versatzY
                                pa(1) = pa(1) - LFT16_ / 2 - dim2 - dim1
                            End If

                        End If

                        ' As in the SL branch, pa returns to world coordinates unless bksw is set,
                        ' and only then is the block inserted.
                        If Not (bksw) Then
                            pa = myDoc.Utility.TranslateCoordinates(pa, ZcCoordinateSystem.zcUCS, ZcCoordinateSystem.zcWorld, 0)
                        End If

                        InsertBlockSection(DrawingName, pa, wi, yv, xv)
                    End If
                Else

                End If

            End If
        Next i

        'Hoeneinblendungen




        If Objlist.Count > 1 Then
            ' Dimensions runs only for more than one element with the box checked. It gets the
            ' last element left in bData and the Px that may have been converted to UCS.
            If chkDimensions.Checked Then Call Dimensions(bData, Px)
        End If
        ' This reads as Not checked Or (Count = 1 And Not glass). VB And and Or do not
        ' short-circuit, so bData(1) is evaluated in every case. BKSWinkel is overwritten with its
        ' radian value.
        If Not chkDimensions.Checked Or Objlist.Count = 1 And Not bData(1)(0) & bData(1)(1) = "GL" Then
            BKSWinkel = Trigo.DegToRad(BKSWinkel)
        End If

    End Sub
End Class
