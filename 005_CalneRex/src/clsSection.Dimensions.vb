' Classifies inserted blocks and prepares dimensioning for the section control. GetAtt turns the
' rotation in element 10 and the codes in elements 6 and 7 of the shared bData array into a code
' from 1 to 8 in BlkIns or BlkIns2. getparam walks ObjectList and appends one entry per element to
' Pa4, Pa5 and Pa8. Glass elements contribute gltotal, and the other elements contribute drawing
' parameters. Dimensions rounds the picked point, fills ObjDimList from ObjectList when it is
' empty, and passes the last element's data to one of four dimensioning routines chosen by SL and
' the radio buttons.
Imports ZWCad
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.Runtime
Imports System.Data
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports TELVOVAN_Lib.Win32
Imports TELVOVAN_Lib


Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Dimensions sets these to the first and last entries of ObjDimList.
    ''' </summary>
    Dim Profil1 As Object
    Dim Profil2 As Object

    Private Sub GetAtt()

        'Get Attributes (Makro 6 and Makro 7) from last inserted Block
        Dim Makro6 As Integer = Convert.ToInt16(bData(6))
        ' The codes are later compared with string literals, which VB converts, so "4" matches the
        ' integer 4.
        Dim Makro7 As Integer = Convert.ToInt16(bData(7))
        ' Both are reset, so a rotation outside every range leaves both at 0, and a call sets at
        ' most one of them.
        BlkIns = 0
        BlkIns2 = 0

        ' All bounds are inclusive. A rotation of 270 or 358 takes this branch.
        If (bData(10) >= (265) And bData(10) <= (275)) Or (bData(10) >= (355) And bData(10) <= (360)) Or (bData(10) >= (0) And bData(10) <= (5)) Then
            ' Makro6 values 4, 6, 5, 7 map to 1–4 when Makro7 is 0 and to 5–8 when it is 1. For
            ' example, Makro6 5 with Makro7 1 gives 7. Any other pair leaves the code at 0.
            If Makro6 = "4" And Makro7 = "0" Then
                BlkIns = 1
            ElseIf Makro6 = "6" And Makro7 = "0" Then
                BlkIns = 2
            ElseIf Makro6 = "5" And Makro7 = "0" Then
                BlkIns = 3
            ElseIf Makro6 = "7" And Makro7 = "0" Then
                BlkIns = 4
            ElseIf Makro6 = "4" And Makro7 = "1" Then
                BlkIns = 5
            ElseIf Makro6 = "6" And Makro7 = "1" Then
                BlkIns = 6
            ElseIf Makro6 = "5" And Makro7 = "1" Then
                BlkIns = 7
            ElseIf Makro6 = "7" And Makro7 = "1" Then
                BlkIns = 8

            End If
        Else
            ' Rotations near 90 or 180 use the same mapping but write BlkIns2.
            If (bData(10) >= (85) And bData(10) <= (95)) Or (bData(10) >= (175) And bData(10) <= (185)) Then


                If Makro6 = "4" And Makro7 = "0" Then
                    BlkIns2 = 1
                ElseIf Makro6 = "6" And Makro7 = "0" Then
                    BlkIns2 = 2
                ElseIf Makro6 = "5" And Makro7 = "0" Then
                    BlkIns2 = 3
                ElseIf Makro6 = "7" And Makro7 = "0" Then
                    BlkIns2 = 4
                ElseIf Makro6 = "4" And Makro7 = "1" Then
                    BlkIns2 = 5
                ElseIf Makro6 = "6" And Makro7 = "1" Then
                    BlkIns2 = 6
                ElseIf Makro6 = "5" And Makro7 = "1" Then
                    BlkIns2 = 7
                ElseIf Makro6 = "7" And Makro7 = "1" Then
                    BlkIns2 = 8

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' bl is passed ByVal and is overwritten in the loop, so the caller's value is unaffected.
    ''' </summary>
    Private Sub getparam(ByVal bl As Integer, ByVal px() As Double)

        Dim m As Integer = 0

        'Get Attributes (Glass Position and Omegaangle) from selected Glass-Elements
        For j As Integer = 0 To ObjectList.Count - 1
            ' This writes the class-level bData, which afterwards holds the last element.
            bData = ObjectList(j)
            bl = bData.Length - 1
            ' The first two characters of element 1 mark glass. m counts only glass elements, so
            ' the nth glass element uses ObjGlassList(m) at index n−1.
            If bData(1)(0) & bData(1)(1) = "GL" Then
                Glassinsert2(ObjGlassList(m), px)
                m = m + 1
                ' gltotal is read after Glassinsert2 has run for this element.
                Pa4.Add(gltotal)
                Pa5.Add(gltotal)
                Pa8.Add(0)
            Else
                'Ausgabe Attributwerte
                DrawingName = bData(5) & ".dwg"
                ' Only row 0 of the first table is read, so an unknown drawing name with no rows
                ' raises an exception.
                m_dts_DrawingListDWGBMP = basInit.g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
                Dim DrawingId As Integer = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP")
                'Fill Parameters m_dts_DrawingParameter
                fill_parameters()
                ' Empty parameter strings become 0, so every element still adds exactly one entry
                ' and the Pa lists stay index-aligned with ObjectList.
                Dim p4 As String = m_str_Parameters(0, 4)
                Dim p5 As String = m_str_Parameters(0, 5)
                Dim p8 As String = m_str_Parameters(0, 8)
                Dim bp4 As Double = 0, bp5 As Double = 0, bp8 As Integer = 0

                If Not p4 = "" Then bp4 = Convert.ToDouble(p4)
                If Not p5 = "" Then bp5 = Convert.ToDouble(p5)
                If Not p8 = "" Then bp8 = Convert.ToInt32(p8)
                If Not (bData(1)(0) & bData(1)(1) = "GL") Then
                    Pa4.Add(bp4)
                    Pa5.Add(bp5)
                    Pa8.Add(bp8)
                End If
            End If


        Next

    End Sub


    Private Sub Dimensions(ByVal bData() As String, ByVal Px() As Double)

        ' Px is an array, so the rounded coordinates written back here are visible to the caller.
        ' When bwd is 1, world coordinates are first translated to the UCS.
        If Not bksw Then
            Dim Py(2) As Double
            If bwd = 1 Then
                Py = myDoc.Utility.TranslateCoordinates(Px, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
                Py(0) = Round(Py(0), 4)
                Py(1) = Round(Py(1), 4)
            Else
                Py(0) = Round(Px(0), 4)
                Py(1) = Round(Px(1), 4)
            End If
            Px(0) = Py(0)
            Px(1) = Py(1)
        End If

        'First Element assign to Profil 1 and Last Element to Profil 2 (Profilname)
        If ObjDimList.Count = 0 Then ObjDimList.AddRange(ObjectList)
        Dim tmpdimscale As Double = myDoc.GetVariable("DIMSCALE")
        Dim Activestyle As ZWCAD.ZcadDimStyle = myDoc.ActiveDimStyle
        Dim DimDli As Double = myDoc.GetVariable("DIMDLI")
        ' For example, DIMDLI 3.75 and DIMSCALE 10 give Round(112.5) = 112 (round-half-even), and
        ' then s2 = Round(74.5) = 74.
        Dim s2Base As Short = Round(DimDli * 3 * tmpdimscale, 0)
        Dim s2 As Short = Round((s2Base - (tmpdimscale * DimDli)), 0)
        Dim DimStyle As String = Activestyle.Name
        Call CheckLayer(DimStyle, myDoc, False)
        Dim Number As Integer = ObjDimList.Count
        Dim bl As Integer
        ' After the loop, bData and bl describe the last element. An empty list leaves bl at 0 and
        ' makes ObjDimList(0) throw.
        For j As Integer = 0 To ObjDimList.Count - 1
            bData = ObjDimList(j)
            bl = bData.Length - 1
        Next

        Profil1 = ObjDimList(0)
        Profil2 = ObjDimList(ObjDimList.Count - 1)
        ' If neither radio button is checked, no dimension is drawn.
        If SL = True Then
            If RadioButton2_Licht.Checked = True Then
                DimensionHorizontal_Licht(bData, Px, bl, DimStyle)
            ElseIf RadioButton1_Achse.Checked = True Then
                DimensionHorizontal_Achse(bData, Px, bl, DimStyle)
            End If
        ElseIf SL = False Then
            If RadioButton2_Licht.Checked = True Then
                DimensionVertikal_Licht(bData, Px, bl, DimStyle)
            ElseIf RadioButton1_Achse.Checked = True Then
                DimensionVertikal_Achse(bData, Px, bl, DimStyle)
            End If
        End If

    End Sub

End Class
