' Works out block-insert codes and per-object parameters for a section's objects, then starts
' dimensioning them in the active drawing. GetAtt turns the codes in the current bData record into
' BlkIns or BlkIns2. getparam walks ObjectList and appends one value per object to each of Pa4,
' Pa5 and Pa8. Dimensions normalises the pick point, derives a scale from system variables and
' hands off to one of four dimensioning routines. getparam and GetAtt share the class-level bData,
' and getparam leaves it on the last object it read.
Imports BricscadApp
Imports BricscadDb
Imports System.Math
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports TD_Mgd
Imports TD_Db

Partial Public Class clsSection
    Inherits UserControl
#Region "Class variables"


#End Region


    ''' <summary>
    ''' Both codes start at 0 and only one of them can be set per call. Both stay 0 when bData(10)
    ''' is outside the listed ranges or the code pair matches none of the branches.
    ''' </summary>
    Private Sub GetAtt()
        Dim DPcode, PCount As Integer
        Dim bl As Boolean
        DPcode = Convert.ToInt16(bData(6))
        PCount = Convert.ToInt16(bData(7))
        BlkIns = 0
        BlkIns2 = 0
        ' This group covers values within 5 of 270 or of 0/360. A value such as 100 matches
        ' neither this group nor the next.
        If (bData(10) >= 265.0 And bData(10) <= 275.0) Or
            (bData(10) >= 355.0 And bData(10) <= 360.0) Or
            (bData(10) >= 0.0 And bData(10) <= 5.0) Then
            ' Codes 4, 6, 5 and 7 map to 1–4 when PCount is 0 and to 5–8 when PCount is 1. For
            ' example, DPcode 5 with PCount 1 gives 7.
            If (DPcode = "4" And PCount = "0") Then
                BlkIns = 1
            ElseIf (DPcode = "6" And PCount = "0") Then
                BlkIns = 2
            ElseIf (DPcode = "5" And PCount = "0") Then
                BlkIns = 3
            ElseIf (DPcode = "7" And PCount = "0") Then
                BlkIns = 4
            ElseIf (DPcode = "4" And PCount = "1") Then
                BlkIns = 5
            ElseIf (DPcode = "6" And PCount = "1") Then
                BlkIns = 6
            ElseIf (DPcode = "5" And PCount = "1") Then
                BlkIns = 7
            ElseIf (DPcode = "7" And PCount = "1") Then
                BlkIns = 8
            End If
        ElseIf (bData(10) >= 85.0 And bData(10) <= 95.0) Or
            (bData(10) >= 175.0 And bData(10) <= 185.0) Then
            ' This is the same mapping, written to BlkIns2 for values within 5 of 90 or 180. For
            ' example, bData(10) = 90 with DPcode 5 and PCount 1 gives BlkIns2 = 7, and BlkIns
            ' stays 0.
            If (DPcode = "4" And PCount = "0") Then
                BlkIns2 = 1
            ElseIf (DPcode = "6" And PCount = "0") Then
                BlkIns2 = 2
            ElseIf (DPcode = "5" And PCount = "0") Then
                BlkIns2 = 3
            ElseIf (DPcode = "7" And PCount = "0") Then
                BlkIns2 = 4
            ElseIf (DPcode = "4" And PCount = "1") Then
                BlkIns2 = 5
            ElseIf (DPcode = "6" And PCount = "1") Then
                BlkIns2 = 6
            ElseIf (DPcode = "5" And PCount = "1") Then
                BlkIns2 = 7
            ElseIf (DPcode = "7" And PCount = "1") Then
                BlkIns2 = 8
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one entry to each of Pa4, Pa5 and Pa8 per ObjectList item, in list order, so index n
    ''' of each list belongs to object n. The lists are not cleared here, so repeated calls keep
    ''' appending.
    ''' </summary>
    Private Sub getparam(ByVal bl As Integer, ByVal px() As Double)
        Dim X, X2, x23, Y, Y2, B, H As String
        Dim Px4, px5, DD As String
        Dim No() As String, m_No As Integer
        Dim bv, j, i, k, ObjI As Integer
        j = 0
        Dim Pa4v, Pa5v As Double
        Dim Pa8v As Integer
        For ObjI = 0 To ObjectList.Count - 1
            bData = ObjectList(ObjI)
            bl = bData.Length - 1
            ' Glass items are recognised by the first two characters of bData(1). j counts them
            ' separately, so the n-th glass item is paired with ObjGlassList(n).
            If bData(1)(0) & bData(1)(1) = "GL" Then
                Glassinsert2(ObjGlassList(j), px)
                j = j + 1
                Pa4.Add(gltotal)
                Pa5.Add(gltotal)
                Pa8.Add(0)
            Else
                ' Other items are looked up in the drawing library by the name in bData(5). After
                ' fill_parameters runs, columns 4, 5 and 8 of row 0 of m_str_Parameters are read.
                ' Rows(0) needs the lookup to return at least one row.
                DrawingName = bData(5) & ".dwg"
                m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
                m_No = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP")
                Me.fill_parameters()
                Px4 = m_str_Parameters(0, 4) : px5 = m_str_Parameters(0, 5)
                DD = m_str_Parameters(0, 8)
                Pa4v = 0.0 : Pa5v = 0.0
                Pa8v = 0
                ' Empty parameter strings default to 0, while non-numeric text raises a conversion
                ' exception.
                If Not Px4 = "" Then Pa4v = Convert.ToDouble(Px4)
                If Not px5 = "" Then Pa5v = Convert.ToDouble(px5)
                If Not DD = "" Then Pa8v = Convert.ToInt32(DD)

                If Not bData(1)(0) & bData(1)(1) = "GL" Then
                    Pa4.Add(Pa4v)
                    Pa5.Add(Pa5v)
                    Pa8.Add(Pa8v)
                End If
            End If
        Next
    End Sub

    Private Sub Dimensions(ByVal bData() As String, ByVal Px() As Double)
        Dim Px1, Px2, Px3, Px0, DiposX, DiposY, gly As Double
        Dim Px4, px5, DiposZ, DiposT As String
        Dim i As Integer
        Dim bl As Integer
        Dim bdata2() As Object = New Object(2) {}
        Dim px1_ As Double()
        px1_ = New Double(2) {}
        Dim GameLayer As AcadLayer = Nothing
        Dim Gamelaenge As Double
        Dim k As Integer
        Dim acadDimStyle As AcadDimStyle

        Dim DiMx, Dime, DimCode, DimLayer, a8, a9, DimType As String
        Dim DiZX, DiZY, WinkelX, WinkelY As String
        Dim WinkelZ As Double
        Dim nx, bo, N, k1, k2 As Integer
        Dim DimNodx, DimNoy, shft As Double
        Dim block As String
        Dim Tolerance1, Tolerance2 As Short
        Dim DZ() As Double
        Dim DX() As Double
        Dim X, X2, x23, DS, Y, Y2, R1, R2, H As String
        ' Unless bksw is set, the point is rounded to four decimals, after a world-to-UCS
        ' translation when bwd is 1. The rounded values are written back into the caller's Px
        ' array.
        If Not bksw Then
            Dim PX_ As Double()
            PX_ = New Double(2) {}
            If bwd = 1 Then
                PX_ = myDoc.Utility.TranslateCoordinates(Px, AcCoordinateSystem.acWorld, AcCoordinateSystem.acUCS, 0)
                PX_(0) = Math.Round(PX_(0), 4)
                PX_(1) = Math.Round(PX_(1), 4)
            Else
                PX_(0) = Math.Round(Px(0), 4)
                PX_(1) = Math.Round(Px(1), 4)
            End If
            Px(0) = PX_(0)
            Px(1) = PX_(1)

        End If
        ' ObjDimList is filled from ObjectList only when it is empty, so an existing list is kept.
        If ObjDimList.Count = 0 Then ObjDimList.AddRange(ObjectList)
        Dim DimScale As Double
        ' Releases above 17 use the annotation scale, so CANNOSCALEVALUE 0.02 gives DimScale 50;
        ' older releases read DIMSCALE.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            DimScale = myDoc.GetVariable("CANNOSCALEVALUE")
            DimScale = 1 / DimScale
        Else
            DimScale = myDoc.GetVariable("DIMSCALE")
        End If
        acadDimStyle = myDoc.ActiveDimStyle
        Dim DimScale1 As Double = myDoc.GetVariable("DIMDLI")
        ' With DIMDLI 3.75 and DimScale 50, 562.5 rounds to even as 562. Tolerance2 = 562 - 187.5
        ' = 374.5, which is stored in a Short as 374.
        Tolerance1 = System.Math.Round(DimScale1 * 3 * DimScale)
        Tolerance2 = Tolerance1 - DimScale * DimScale1
        Dim layn As String
        Dim sst As String
        layn = acadDimStyle.Name

        ' The layer is named after the active dimension style and is passed to CheckLayer before
        ' any routine uses it.
        basLayertools.CheckLayer(layn, myDoc, False)
        Dim k9 As Integer = ObjDimList.Count - 1
        ' This loop only leaves bData (the parameter here) on the last ObjDimList entry and bl on
        ' that entry's last index, and both are passed to the routines below.
        For k = 0 To k9
            Dim Pa4v, Pa5v, Pa8v As Integer
            bData = ObjDimList.Item(k)
            bl = bData.Length - 1
        Next
        Profil1 = ObjDimList(0)
        Dim k8 As Integer = ObjDimList.Count - 1
        Profil2 = ObjDimList(k8)
        ' SL picks horizontal or vertical, and the radio buttons pick the Licht or Achse variant.
        ' With neither button checked, no routine runs.
        If SL = True Then
            If RadioButton2_Licht.Checked Then
                DimensionHorizontal_Licht(bData, Px, bl, layn)
            ElseIf RadioButton1_Achse.Checked Then
                DimensionHorizontal_Achse(bData, Px, bl, layn)
            End If
        ElseIf SL = False Then
            If RadioButton2_Licht.Checked Then
                DimensionVertikal_Licht(bData, Px, bl, layn)
            ElseIf RadioButton1_Achse.Checked Then
                DimensionVertikal_Achse(bData, Px, bl, layn)
            End If
        End If
    End Sub


End Class
