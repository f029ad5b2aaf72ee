' Works out per-object values for a section built from a list of profile rows and starts
' dimensioning it in the drawing. GetAtt turns the angle and two code fields of the current bData
' row into BlkIns or BlkIns2. getparam fills Pa4, Pa5 and Pa8 in step with ObjectList. Dimensions
' normalises the point, derives a scale from the document and passes the last row to one of four
' dimensioning routines.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports GTRONIC
Imports Gma.CodeCloud.Controls

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Resets both codes, then angles within 5 degrees of 270, 0 or 360 set BlkIns and those within
    ''' 5 of 90 or 180 set BlkIns2. Field 6 values 4, 6, 5, 7 give codes 1 to 4 when field 7 is 0
    ''' and 5 to 8 when it is 1; for example angle 180 with fields 5 and 1 gives BlkIns2 = 7. Other
    ''' combinations leave both at 0.
    ''' </summary>
    Private Sub GetAtt()
        Dim ewnr As Integer = Convert.ToInt16(bData(6))
        Dim egnr As Integer = Convert.ToInt16(bData(7))
        BlkIns = 0
        BlkIns2 = 0
        If (bData(10) >= 265 And bData(10) <= 275) Or (bData(10) >= 355 And bData(10) <= 360) Or (bData(10) >= 0 And bData(10) <= 5) Then
            If ewnr = "4" And egnr = "0" Then
                BlkIns = 1
            ElseIf ewnr = "6" And egnr = "0" Then
                BlkIns = 2
            ElseIf ewnr = "5" And egnr = "0" Then
                BlkIns = 3
            ElseIf ewnr = "7" And egnr = "0" Then
                BlkIns = 4
            ElseIf ewnr = "4" And egnr = "1" Then
                BlkIns = 5
            ElseIf ewnr = "6" And egnr = "1" Then
                BlkIns = 6
            ElseIf ewnr = "5" And egnr = "1" Then
                BlkIns = 7
            ElseIf ewnr = "7" And egnr = "1" Then
                BlkIns = 8
            End If
        ElseIf (bData(10) >= 85 And bData(10) <= 95) Or (bData(10) >= 175 And bData(10) <= 185) Then
            If ewnr = "4" And egnr = "0" Then
                BlkIns2 = 1
            ElseIf ewnr = "6" And egnr = "0" Then
                BlkIns2 = 2
            ElseIf ewnr = "5" And egnr = "0" Then
                BlkIns2 = 3
            ElseIf ewnr = "7" And egnr = "0" Then
                BlkIns2 = 4
            ElseIf ewnr = "4" And egnr = "1" Then
                BlkIns2 = 5
            ElseIf ewnr = "6" And egnr = "1" Then
                BlkIns2 = 6
            ElseIf ewnr = "5" And egnr = "1" Then
                BlkIns2 = 7
            ElseIf ewnr = "7" And egnr = "1" Then
                BlkIns2 = 8
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one value to each of Pa4, Pa5 and Pa8 per ObjectList row, keeping their indexes
    ''' aligned. Glass rows consume ObjGlassList in order through td.
    ''' </summary>
    Private Sub getparam(ByVal bl As Integer, ByVal px() As Double)
        Dim td As Integer = 0
        For i As Integer = 0 To ObjectList.Count - 1
            bData = ObjectList.Item(i)
            bl = bData.Length - 1
            ' A row is glass when field 1 starts with "GL". It gets gltotal for Pa4 and Pa5, 0 for
            ' Pa8, and no drawing lookup.
            If bData(1)(0) & bData(1)(1) = "GL" Then
                Glassinsert2(ObjGlassList(td), px)
                td += 1
                Pa4.Add(gltotal)
                Pa5.Add(gltotal)
                Pa8.Add(0)
                Continue For
            End If
            DrawingName = bData(5) & ".dwg"
            ' The drawing is found by field 5 plus ".dwg", and row 0 of the result is read, so an
            ' unmatched name throws here.
            m_dts_DrawingListDWGBMP = basInit.g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
            Dim _ID_Drawing As Integer = CInt(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP"))
            fill_parameters()
            Dim pg4t As String = m_str_Parameters(0, 4)
            Dim pg5t As String = m_str_Parameters(0, 5)
            Dim pg8t As String = m_str_Parameters(0, 8)
            Dim pg4n As Double = 0.0
            Dim pg5n As Double = 0.0
            Dim pg8n As Integer = 0
            ' Blank parameter cells count as 0.
            If pg4t <> "" Then pg4n = Convert.ToDouble(pg4t)
            If pg5t <> "" Then pg5n = Convert.ToDouble(pg5t)
            If pg8t <> "" Then pg8n = Convert.ToInt32(pg8t)
            If bData(1)(0) & bData(1)(1) <> "GL" Then
                Pa4.Add(pg4n)
                Pa5.Add(pg5n)
                Pa8.Add(pg8n)
            End If
        Next i

    End Sub
    Private Sub Dimensions(ByVal bData() As String, ByVal Px() As Double)
        Dim unipoint(2) As Object
        Dim point(2) As Double
        Dim myLayer As GcadVbaLib.GcadLayer = Nothing
        ' Unless bksw is set, the point is moved into the current UCS when bwd is 1, then rounded
        ' to 4 decimals. Because arrays are references, the caller's Px changes too.
        If bksw = False Then
            Dim unewP(2) As Double
            If bwd = 1 Then
                unewP = myDoc.Utility.TranslateCoordinates(Px, GcadVbaLib.GcCoordinateSystem.gcWorld, GcadVbaLib.GcCoordinateSystem.gcUCS, 0)
                unewP(0) = Math.Round(unewP(0), 4)
                unewP(1) = Math.Round(unewP(1), 4)
            Else
                unewP(0) = Math.Round(Px(0), 4)
                unewP(1) = Math.Round(Px(1), 4)
            End If
            Px(0) = unewP(0)
            Px(1) = unewP(1)
        End If
        ' Seeded from ObjectList only once. It must not be empty, since item 0 is read below.
        If ObjDimList.Count = 0 Then
            ObjDimList.AddRange(ObjectList)
        End If
        Dim dscale As Double
        ' Above ACADVER 17 the inverse of the annotation scale is used, so 0.02 gives dscale 50.
        ' Older versions use DIMSCALE.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            Dim annoscale As Double = myDoc.GetVariable("CANNOSCALEVALUE")
            dscale = 1 / annoscale
        Else
            dscale = myDoc.GetVariable("DIMSCALE")
        End If

        Dim ads As GcadVbaLib.GcadDimStyle = myDoc.ActiveDimStyle
        Dim dimdli As Double = myDoc.GetVariable("DIMDLI")
        ' DIMDLI 10 with dscale 1 gives ABstand 30 and ZAbstand 20.
        Dim ABstand = CShort(dimdli * 3 * dscale)
        Dim ZAbstand = CShort(ABstand - (dscale * dimdli))
        Dim DimStyleName = ads.Name

        'Check if layer exist otherwise create it
        basLayertools.CheckLayer(DimStyleName, myDoc, False)
        Dim objlength As Integer = ObjDimList.Count
        Dim eblgl4 As Integer
        ' Leaves bData as the last ObjDimList row and eblgl4 as its last index.
        For i As Integer = 0 To objlength - 1
            bData = ObjDimList.Item(i)
            eblgl4 = bData.Length - 1
        Next i
        Profil1 = ObjDimList.Item(0)

        Dim Last As Integer = ObjDimList.Count - 1
        Profil2 = ObjDimList.Item(Last)
        ' SL picks horizontal or vertical, and the radio buttons pick Licht or Achse. With neither
        ' button checked, nothing is dimensioned.
        If SL = True Then
            If RadioButton2_Licht.Checked = True Then
                DimensionHorizontal_Licht(bData, Px, eblgl4, DimStyleName)
            ElseIf RadioButton1_Achse.Checked = True Then
                DimensionHorizontal_Achse(bData, Px, eblgl4, DimStyleName)
            End If
        ElseIf SL = False Then
            If RadioButton2_Licht.Checked = True Then
                DimensionVertikal_Licht(bData, Px, eblgl4, DimStyleName)
            ElseIf RadioButton1_Achse.Checked = True Then
                DimensionVertikal_Achse(bData, Px, eblgl4, DimStyleName)
            End If
        End If

    End Sub

End Class
