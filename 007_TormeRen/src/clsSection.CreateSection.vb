' Places one section of library drawing blocks in the current document. It opens a new named
' group, then builds ObjDimList from the rows whose Pa8 code is 20 or 30, ordered by a name key or
' a level key. Next it walks every row of Objlist in input order: glass rows go to Glassinsert,
' and all other rows are inserted as drawing blocks through InsertBlockSection. For a block,
' fill_parameters supplies the field layout values, and the insert point and angle come from the
' row's angle, from SL and SLDirections, and from the BlkIns/BlkIns2 modes. Px is shared with
' Glassinsert and Dimensions, and it may be rewritten in UCS on the first block. After the loop,
' dimensions may be drawn and BKSWinkel is converted to radians.
Partial Public Class clsSection
  Inherits System.Windows.Forms.UserControl

  Private Sub CreateSection(ByVal Objlist As ArrayList, ByVal Px As Double(), ByVal IpBlock As Double(), ByVal GIpBlock As Double())

    Dim qZ As Double
    Dim Winkel As Double
    Dim IPx(2), wx As Double
    Dim GroupCounter As Object

    qZ = 0

    Dim i1, i8, Einfg_Art, i7, Dimension1, Dimension2 As Double
    Dim i14, i16, i17, o As Integer
    Dim qY As Integer
    Dim q4 As Double = 0
    Dim q5 As Double = 0

    Dim o2, o3, o4 As Object, j9, kx As Double
    Dim l1 As Double
    Dim l2 As Integer
    Dim q6 As String

    Try
      ' The counter lives in the document variable USERi1 and is written back incremented, so the
      ' next call gets the next number. A timestamp to the second is appended, so a counter of 4
      ' gives "SE4_" followed by yyMMddHHmmss. If any of this fails, the error text is shown and
      ' the method carries on with the group it had before.
      GroupCounter = myDoc.GetVariable("USERi1")
      myDoc.SetVariable("USERi1", GroupCounter + 1)
      AcGrpSection = myDoc.Groups.Add("SE" & GroupCounter & "_" & Format(Now, "yyMMddHHmmss").ToString)
    Catch ex As Exception
      MsgBox(Err.Description, MsgBoxStyle.SystemModal)
    End Try

    getparam(o, Px)

    'Looks for the same Section Names

    Dim Sect_List As New ArrayList
    Dim Sect_ListLUP As New ArrayList
    Dim Sect_ListConnect As New ArrayList

    Dim SectSname, SectLup As Double, Rowcounter As Integer
    SectSname = 0
    SectLup = 0
    Rowcounter = 0

    'Splitsign Detection
    Dim SplitSign As String
    Dim runv As Integer

    SplitSign = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    ' Pa8 is read at the same index as Objlist, so it needs at least as many entries. Index 13 of
    ' a row is the name key and index 14 the level key; both are collected, along with the row
    ' itself, for codes 20 and 30.
    For runv = 0 To Objlist.Count - 1

      If Pa8(runv) = 30 Or Pa8(runv) = 20 Then
        SectSname = Objlist.Item(runv)(13)
        SectLup = Objlist.Item(runv)(14)
        Sect_List.Add(SectSname)
        Sect_ListLUP.Add(SectLup)
        Sect_ListConnect.Add(Objlist(runv))
        Rowcounter = Rowcounter + 1
      End If

    Next

    ' The key lists are sorted, but Sect_ListConnect keeps the input order. The loops below
    ' rebuild ObjDimList in key order by matching values. A repeated key is matched only once, so
    ' each entry is added once.
    Sect_List.Sort()
    Sect_ListLUP.Sort()

    sect = False

    ' sect ends up True when any entry is "90", "91" or "10" and the first and last Pa8 entries
    ' differ. For example, {20, 90, 30} gives True, while {20, 90, 20} leaves it False.
    For j = 0 To Pa8.Count - 1
      If Pa8(j) = "90" Or Pa8(j) = "91" Or Pa8(j) = "10" Then
        Dim LastPa8 As Integer
        LastPa8 = Pa8.Count - 1
        If Pa8(0) <> Pa8(LastPa8) Then
          sect = True
        End If
      End If

    Next


    ' ObjDimList is emptied first, so it holds only this call's rows.
    ObjDimList.Clear()

    If SL Then

      ' SL sorts by the name key (column 13), otherwise by the level key (column 14). For names B,
      ' A, B in input order, the sorted keys are A, B, B. The A pass adds row two, the first B
      ' pass adds rows one and three, and the second B is skipped.
      For Trow = 0 To Rowcounter - 1
        If Trow > 0 AndAlso Sect_List(Trow) = Sect_List(Trow - 1) Then Continue For

        For QZ1 = 0 To Sect_List.Count - 1
          If Sect_ListConnect(QZ1)(13) = Sect_List(Trow) Then
            ObjDimList.Add(Sect_ListConnect(QZ1))
          End If
        Next

      Next


    Else

      For Trow = 0 To Rowcounter - 1
        If Trow > 0 AndAlso Sect_ListLUP(Trow) = Sect_ListLUP(Trow - 1) Then Continue For
        For QZ1 = 0 To Sect_ListLUP.Count - 1
          If Sect_ListConnect(QZ1)(14) = Sect_ListLUP(Trow) Then
            ObjDimList.Add(Sect_ListConnect(QZ1))
          End If
        Next
      Next

    End If


    'Render the block
    Dim Glasszaehler As Integer

    Glasszaehler = 0

    ' Rows are drawn in input order, not in the ObjDimList order built above.
    For QZaehler1 = 0 To Objlist.Count - 1

      ' Insert
      bData = Objlist(QZaehler1)
      o = bData.Length - 1   'parameter+1
      'Insert GLASS

      If (bData(1)(0) & bData(1)(1)) = "GL" Then

        Glassinsert(ObjGlassList(Glasszaehler), Px, GIpBlock)

        Glasszaehler = Glasszaehler + 1

      Else

        ' Column 5 names the library drawing. The lookup's first result row is read directly, so
        ' an empty result throws here.
        DrawingName = bData(5) & ".dwg"

        m_dts_DrawingListDWGBMP = g_obj_MD.DrawingLIBManager.getDrawingList_PD(DrawingName)
        Dim DrawingIDP As Integer
        DrawingIDP = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("DrawingIDP")
        fill_parameters()

        Dim E94E, E95E As String
        Dim E100E As String
        Dim E101E As String
        Dim E104E As String
        Dim E105E, E106E, E107E As String
        ' These values come from row 0 of m_str_Parameters, which fill_parameters has just
        ' refilled for this drawing.
        E94E = (m_str_Parameters(0, 4))   'Feldvorgabe
        E95E = (m_str_Parameters(0, 5))    'Feldvorgabe 
        E100E = (m_str_Parameters(0, 8))   'Feldbeschreibung aktiv  =99
        E101E = (m_str_Parameters(0, 17))  'Textanfang A connect xa 
        E104E = (m_str_Parameters(0, 18))  'Textbreite
        E105E = (m_str_Parameters(0, 21))  'Ausgabestil
        E106E = (m_str_Parameters(0, 22))  'Schriftgröße

        Dim E94, E95a As Double
        Dim E95 As Integer
        Dim E100 As String
        Dim E101 As Double
        Dim E104 As Double
        Dim E105 As String
        Dim E106 As Double


        E94 = 0
        E95a = 0
        E95 = 0
        E101 = 0
        E104 = 0
        E105 = ""
        E106 = 0

        ' An empty text keeps the default of 0 or "". Other text goes through Convert with the
        ' current culture, so a malformed number throws, and nothing here catches it.
        If E94E <> "" Then E94 = Convert.ToDouble(E94E)
        If E95E <> "" Then E95a = Convert.ToDouble(E95E)

        ' E95 is an integer, while later tests compare it with strings such as "20". VB turns the
        ' string into a number for those tests, so they hold when E95 is 20.
        If E100E <> "" Then E95 = Convert.ToInt32(E100E)

        If E101E <> "" Then E101 = Convert.ToDouble(E101E)
        If E104E <> "" Then E104 = Convert.ToDouble(E104E)
        If E105E <> "" Then E105 = Convert.ToString(E105E)
        If E106E <> "" Then E106 = Convert.ToDouble(E106E)

        ' d22 is only ever set to True here, so one row with a non-zero font size leaves it True
        ' for all later rows.
        If E106 <> 0 Then d22 = True

        ' Pa9 holds the E95 codes that lead to a block insert. A row whose code is missing, for
        ' example 99, gets its point computed but is never inserted.
        Dim Pa9(12) As Integer
        Pa9(0) = 0
        Pa9(1) = 10
        Pa9(2) = 11
        Pa9(3) = 20
        Pa9(4) = 21
        Pa9(5) = 30
        Pa9(6) = 32
        Pa9(7) = 33
        Pa9(8) = 41
        Pa9(9) = 51
        Pa9(10) = 80
        Pa9(11) = 90
        Pa9(12) = 91

        GetAtt()

        Dim InsPoint(2) As Double

        ' Unless bksw is set, Px is turned from world to UCS once, while bwd is 1, and kept in
        ' Px, as Glassinsert and Dimensions keep it, so later blocks take Px as it is.
        If bwd = 1 And Not bksw Then

          ' Both coordinates are rounded to 4 decimals, so later offsets start from the same
          ' rounded values whichever branch runs.
          InsPoint = myDoc.Utility.TranslateCoordinates(Px, BricscadDb.AcCoordinateSystem.acWorld, BricscadDb.AcCoordinateSystem.acUCS, 0)
          InsPoint(0) = Math.Round(InsPoint(0), 4)
          InsPoint(1) = Math.Round(InsPoint(1), 4)
          Px(0) = InsPoint(0)
          Px(1) = InsPoint(1)

        Else

          InsPoint(0) = Math.Round(Px(0), 4)
          InsPoint(1) = Math.Round(Px(1), 4)

        End If

        bwd = bwd + 1

        'Direction
        '0 = horizontal Right  AcTr
        '1 = horizontal Left   Acli
        '2 = vertical right    AcTr
        '3 = vertical left     Acli
        Dim dir As Integer
        dir = 0

        ' Only the SL branch below uses dir 0 and 1; the other branch uses 2 and 3.
        If SL And SLDirections Then
          dir = 0
        ElseIf SL And SLDirections = 0 Then
          dir = 1
        ElseIf SL = 0 And SLDirections Then
          dir = 2
        ElseIf SL = 0 And SLDirections = 0 Then
          dir = 3
        End If

        If SL Then

          ' Angles within 5 degrees of 0, 90, 180, 270 or 360 take the straight path: X is column
          ' 13 plus IpBlock(0), and Y stays at Px(1). For example, 88 is straight, but 45 goes to
          ' the oblique path.
          If bData(10) >= 265 And bData(10) <= 275 Or bData(10) >= 355 And bData(10) <= 360 Or bData(10) >= 0 And bData(10) <= 5 Or bData(10) >= 85 And bData(10) <= 95 Or bData(10) >= 175 And bData(10) <= 185 Then

            IPx(0) = Convert.ToDouble(bData(13)) + IpBlock(0)
            IPx(1) = Px(1)
            IPx(2) = 0
            IPx(0) = Math.Round(IPx(0), 4)
            IPx(1) = Math.Round(IPx(1), 4)

            Dim in_Block_Winkel As Double

            in_Block_Winkel = bData(10)

            ' The angle is reduced by 0, 180, 90 or 270 depending on the mode group. When no group
            ' matches, Winkel keeps the value from the previous row, or 0 on the first row.
            If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
              in_Block_Winkel = in_Block_Winkel - 180
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
              in_Block_Winkel = in_Block_Winkel - 90
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
              in_Block_Winkel = in_Block_Winkel - 270
              Winkel = in_Block_Winkel
            End If

          Else

            Dim A412, aa3, aa4, aa5, aa6, aa7, aa8, aa9, aa13, aa14 As Double
            Dim Inc_Array As Double
            Dim Delete_Array As Array

            A412 = bData(10)
            ' The horizontal oblique branch always inserts at 0 degrees.
            Winkel = 0
            ' The oblique path shifts X by the run over the rise from SP1(1) to column 14, less
            ' half the width (column 2) over the cosine. At 60 degrees, A412 is 30 degrees. A rise
            ' of 100 gives aa5 = 57.735, a width of 20 gives aa6 = 11.547, and X = column 13 +
            ' 46.188 - aa9.
            A412 = 90 - A412
            A412 = Trigo.DegToRad(A412)

            aa4 = SP1(1) - bData(14)

            aa5 = aa4 * Math.Tan(A412)

            aa6 = bData(2) / 2 / Math.Cos(A412)

            aa8 = InsPoint(1)
            aa9 = 0
            ' For the listed styles, aa9 pulls X back by half the field width plus the font size;
            ' for example, 50 and 2.5 give 27.5.
            If (E105 = "T" And E95 = "20") Or (E105 = "LO" And E95 = "20") Or (E105 = "R" And E95 = "20") Or E105 = "L" Or E105 = "U" Or E105 = "UO" Or E105 = "Z" Or E105 = "HS" Or E105 = "US" Or E105 = "ZH" Or E105 = "LX" Then aa9 = E94 / 2 + E106

            ' Centering moves Y by half the field height, down for dir 0 and up for dir 1.
            If CheckBox_zentrieren.Checked = True Then
              If dir = 0 Then
                aa8 = aa8 - (E95a / 2)
              ElseIf dir = 1 Then
                aa8 = aa8 + (E95a / 2)
              End If
            Else
              aa8 = aa8
            End If

            If dir = 1 Then

            End If


            IPx(0) = Convert.ToDouble(bData(13)) + (aa5 - aa6) - aa9
            IPx(1) = aa8
            IPx(2) = 0

            IPx(0) = Math.Round(IPx(0), 4)
            IPx(1) = Math.Round(IPx(1), 4)


          End If


          If (Pa9.Contains(E95)) Then

            If dir = 0 Then

              ' l1 and i7 are the last two arguments of InsertBlockSection. Each is set to +1 or
              ' -1 from a table keyed by dir and the two mode values.
              If (BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 Or BlkIns2 = 2 Or BlkIns2 = 3) Then
                l1 = 1
                i7 = -1
              Else
                If BlkIns2 = 5 Or BlkIns2 = 8 Then
                  l1 = -1
                  i7 = -1

                ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                  l1 = -1
                  i7 = 1

                Else
                  l1 = 1
                  i7 = 1
                End If
              End If

            ElseIf dir = 1 Then

              If BlkIns = 1 Or BlkIns = 4 Or BlkIns2 = 2 Or BlkIns2 = 3 Then
                l1 = 1
                i7 = 1

              ElseIf BlkIns = 5 Or BlkIns = 8 Then
                l1 = -1
                i7 = -1

              ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                l1 = 1
                i7 = 1

              ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                l1 = 1
                i7 = -1
              Else
                l1 = -1
                i7 = 1
              End If
            End If

            Dim TF As Boolean = 0

            ' TF marks modes 5 to 8 in either BlkIns or BlkIns2; later tests use it together with
            ' dir.
            If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then

              TF = 1

            End If

            Dim i19 As Double
            Dim i122 As Double

            i19 = 0
            i122 = 0

            'x direction offset at Label
            If E101 <> 0 And E104 <> 0 And E105 = "Z" Then
              ' And binds tighter than Or, so this reads dir = 0 Or (dir = 1 And TF). With E94 =
              ' 50, E101 = 10 and E104 = 20, dir 0 gives i19 = (50 - 30) / 2 = 10.
              If dir = 0 Or dir = 1 And TF = True Then
                Dim aa15 As Double
                aa15 = E101 + E104

                i19 = (E94 - aa15) / 2
              ElseIf dir = 1 Then
                Dim aa18 As Double
                aa18 = E101 + E104
                i19 = (aa18 - E94) / 2
              End If
            End If

            'Direction:

            Dim Direc As Boolean = True

            ' For these styles Direc becomes False, and i19 becomes the font size plus half the
            ' width; for example, E106 = 2.5 and E94 = 50 give 27.5.
            If (E105 = "T" And E95 = "20") Or (E105 = "L") Or (E105 = "U") Or (E105 = "R" And E95 = "20") Or (E105 = "UO" Or E105 = "LO") Or (E105 = "HS" And E95 = "20") _
           Or (E105 = "HS" And E95 = "30") Or (E105 = "HS" And E95 = "80") _
           Or (E105 = "US" Or E105 = "ZH") Then

              Direc = False

              If dir = 0 Or dir = 1 And TF = True Then
                i19 = E106 + E94 / 2
              End If

            ElseIf E105 = "HS" And E95 = "21" And dir = 1 Then

              If TF <> True Then
                i19 = E106 - E94 / 2
              Else
                i19 = E94 / 2 - E106
              End If

            ElseIf E105 = "LX" And E95 = "20" Then

              If TF <> True And dir = 1 Then
                i19 = i19 - E106 - E94 / 2 + E104
              Else
                i19 = i19 + E94 / 2 + E106 - E104
              End If

            ElseIf E105 = "HS" And E95 = "21" And dir = 0 Then
              i19 = E94 / 2 - E106

            ElseIf E105 = "LX" And E95 = "30" Then

              If TF <> True And SLDirections = 0 Then
                i19 = E104 - E94 / 2
              Else
                i19 = 5
              End If

            End If

            ' This replaces any i19 set above. With E94 = 50, E101 = 10 and E106 = 2.5, dir 0
            ' gives 17.5, and dir 1 without TF gives 10 - 2.5 - 25 = -17.5.
            If E105 = "Z" And E95 = "20" Then
              If dir = 0 Or dir = 1 And TF = True Then
                i19 = E106
                i19 = E94 / 2 - E101 + E106
              ElseIf dir = 1 Then
                i19 = E101 - E106 - E94 / 2
              End If
            End If

            ' i122 later offsets the point by one field height, E95a, for the BlkIns2 modes 5 to 8
            ' and for the listed styles.
            If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
              i122 = E95a
            End If

            If (E105 = "VKT" And E95 = "30") Or (E105 = "VKT" And E95 = "10") Or (E105 = "F" And E95 = "0") Then
              i122 = E95a
            End If

            Dim FX As Double = 0
            Dim FY As Double = 0

            ' When not centering, FX and FY add half the field width and half the height, positive
            ' for dir 0 and negative for dir 1.
            If CheckBox_zentrieren.Checked = False Then
              If dir = 0 Then
                FX = E94 / 2
                FY = (E95a / 2)
              ElseIf dir = 1 Then
                FX = -(E94 / 2)
                FY = -(E95a / 2)
              End If
            End If

            ' The modes are picked by angle. Angles 230–310, 320–360 and 0–40 use BlkIns; all
            ' others, such as 315 or 120, use BlkIns2.
            If bData(10) >= 230 And bData(10) <= 310 Or bData(10) >= 320 And bData(10) <= 360 Or bData(10) >= 0 And bData(10) <= 40 Then
              If dir = 0 Then
              ElseIf dir = 1 Then
                If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then
                  If Direc <> True Then
                    i19 = -(E106 + E94 / 2)
                  End If
                ElseIf BlkIns = 5 Or BlkIns = 6 Then
                  i122 = E95a
                ElseIf BlkIns = 7 Or BlkIns = 8 Then
                  i122 = -E95a
                End If
              End If

              ' Modes 1 to 4 move Y by i19 and FX, and modes 3 and 4 also move X by one field
              ' height. Modes 5 to 8 move X by half the width and i19, and Y by half the height,
              ' i122 and FY.
              If BlkIns = 1 Then
                IPx(1) = IPx(1) - i19 + FX
              ElseIf BlkIns = 2 Then
                IPx(1) = IPx(1) + i19 + FX
              ElseIf BlkIns = 3 Then
                IPx(1) = IPx(1) - i19 + FX
                IPx(0) = IPx(0) + E95a
              ElseIf BlkIns = 4 Then
                IPx(1) = IPx(1) + i19 + FX
                IPx(0) = IPx(0) + E95a
              ElseIf BlkIns = 5 Then
                IPx(0) = IPx(0) + (E94 / 2) - i19
                IPx(1) = IPx(1) + E95a / 2 - i122 + FY
              ElseIf BlkIns = 6 Then
                IPx(0) = IPx(0) + (E94 / 2) + i19
                IPx(1) = IPx(1) + E95a / 2 - i122 + FY
              ElseIf BlkIns = 7 Then
                IPx(0) = IPx(0) + (E94 / 2) - i19
                IPx(1) = IPx(1) - E95a / 2 - i122 + FY
              ElseIf BlkIns = 8 Then
                IPx(0) = IPx(0) + (E94 / 2) + i19
                IPx(1) = IPx(1) - E95a / 2 - i122 + FY
              End If

            Else
              If dir = 0 Then

              ElseIf dir = 1 Then

                If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                  If Direc <> True Then
                    i19 = -(E106 + E94 / 2)
                  End If
                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then
                  i122 = 0

                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then
                  i122 = 0
                End If

              End If

              ' The BlkIns2 offsets subtract the height or half the width in X where the BlkIns
              ' table adds them.
              If BlkIns2 = 1 Then
                IPx(1) = IPx(1) - i19 + FX
              ElseIf BlkIns2 = 2 Then
                IPx(1) = IPx(1) + i19 + FX
              ElseIf BlkIns2 = 3 Then
                IPx(1) = IPx(1) - i19 + FX
                IPx(0) = IPx(0) - E95a

              ElseIf BlkIns2 = 4 Then
                IPx(1) = IPx(1) + i19 + FX
                IPx(0) = IPx(0) - E95a

              ElseIf BlkIns2 = 5 Then
                IPx(0) = IPx(0) - E94 / 2 + i19
                IPx(1) = IPx(1) - E95a / 2 + i122 + FY
              ElseIf BlkIns2 = 6 Then
                IPx(0) = IPx(0) - E94 / 2 - i19
                IPx(1) = IPx(1) - E95a / 2 + i122 + FY
              ElseIf BlkIns2 = 7 Then
                IPx(0) = IPx(0) - E94 / 2 + i19
                IPx(1) = IPx(1) + E95a / 2 - i122 + FY
              ElseIf BlkIns2 = 8 Then
                IPx(0) = IPx(0) - E94 / 2 - i19
                IPx(1) = IPx(1) + E95a / 2 - i122 + FY
              End If
            End If

            ' The point was worked out in UCS, so it goes back to world coordinates unless bksw is
            ' set. InsertBlockSection then gets the point, angle, i7 and l1.
            If bksw = 0 Then

              ' ** BKS Hauptkoord-> Weltkoord
              IPx = myDoc.Utility.TranslateCoordinates(IPx, BricscadDb.AcCoordinateSystem.acUCS, BricscadDb.AcCoordinateSystem.acWorld, 0)

            End If

            InsertBlockSection(DrawingName, IPx, Winkel, i7, l1)
          End If

        Else

        End If

        ' The vertical layout repeats the horizontal one with the axes swapped: Y is derived from
        ' column 14, and X from Px(0) or InsPoint(0).
        If Not SL Then

          If bData(10) >= 265 And bData(10) <= 275 Or bData(10) >= 355 And bData(10) <= 360 Or bData(10) >= 0 And bData(10) <= 5 Or bData(10) >= 85 And bData(10) <= 95 Or bData(10) >= 175 And bData(10) <= 185 Then

            IPx(0) = Px(0)
            IPx(1) = Convert.ToDouble(bData(14)) + IpBlock(1)
            IPx(2) = 0

            IPx(0) = Math.Round(IPx(0), 4)
            IPx(1) = Math.Round(IPx(1), 4)

            Dim in_Block_Winkel As Double

            in_Block_Winkel = bData(10)

            If BlkIns = 1 Or BlkIns = 2 Or BlkIns2 = 1 Or BlkIns2 = 2 Then
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 3 Or BlkIns = 4 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
              in_Block_Winkel = in_Block_Winkel - 180
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns2 = 5 Or BlkIns2 = 6 Then
              in_Block_Winkel = in_Block_Winkel - 90
              Winkel = in_Block_Winkel
            ElseIf BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 7 Or BlkIns2 = 8 Then
              in_Block_Winkel = in_Block_Winkel - 270
              Winkel = in_Block_Winkel
            End If

          Else

            Dim A4, Aa9, Aa10, Aa11, Aa12, Aa13, Aa14, Aa15, Aa19, Aa20 As Double

            Dim Inc_Array As Double
            Dim Delete_Array As Array

            A4 = bData(10)
            Winkel = 90
            ' Here the angle is measured from 180 and the rotation is always 90. At 150 degrees,
            ' A4 is 30 degrees. A horizontal distance of 100 gives Aa11 = 57.735, a width of 20
            ' gives Aa12 = 11.547, and Y = column 14 - 69.282 - Aa13.
            A4 = 180 - A4
            A4 = Trigo.DegToRad(A4)

            Aa10 = SP1(0) - bData(13)

            If Aa10 < 0 Then
              ' Subtracting twice a negative value flips its sign, so -40 becomes 40.
              Aa10 = Aa10 - 2 * Aa10 ' ** -> Absolutwert
            End If

            Aa11 = Aa10 * Math.Tan(A4)

            Aa12 = bData(2) / 2 / Math.Cos(A4)

            Aa14 = InsPoint(0)
            Aa13 = 0
            If (E105 = "T" And E95 = "20") Or (E105 = "LO" And E95 = "20") Or (E105 = "R" And E95 = "20") Or E105 = "L" Or E105 = "U" Or E105 = "UO" Or E105 = "Z" Or E105 = "HS" Or E105 = "US" Or E105 = "ZH" Or E105 = "LX" Then Aa13 = E94 / 2 + E106

            ' Centering moves X by half the field height, minus for dir 2 and plus for dir 3.
            If CheckBox_zentrieren.Checked = True Then
              If dir = 2 Then
                Aa14 = Aa14 - (E95a / 2)
              ElseIf dir = 3 Then
                Aa14 = Aa14 + (E95a / 2)
              End If
            Else
              Aa14 = Aa14
            End If


            IPx(0) = Aa14

            IPx(1) = Convert.ToDouble(bData(14)) + (-Aa11 - Aa12) - Aa13
            IPx(2) = 0

            IPx(0) = Math.Round(IPx(0), 4)
            IPx(1) = Math.Round(IPx(1), 4)

          End If


          If (Pa9.Contains(E95)) Then

            ' dir 3 uses the same l1/i7 table as dir 0, and dir 2 the same as dir 1.
            If dir = 3 Then

              If (BlkIns = 1 Or BlkIns = 4 Or BlkIns = 5 Or BlkIns = 8 Or BlkIns2 = 2 Or BlkIns2 = 3) Then
                l1 = 1
                i7 = -1
              Else
                If BlkIns2 = 5 Or BlkIns2 = 8 Then
                  l1 = -1
                  i7 = -1

                ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                  l1 = -1
                  i7 = 1

                Else
                  l1 = 1
                  i7 = 1
                End If
              End If

            ElseIf dir = 2 Then

              If (BlkIns = 1 Or BlkIns = 4 Or BlkIns2 = 2 Or BlkIns2 = 3) Then
                l1 = 1
                i7 = 1

              ElseIf BlkIns = 5 Or BlkIns = 8 Then
                l1 = -1
                i7 = -1

              ElseIf BlkIns2 = 6 Or BlkIns2 = 7 Then
                l1 = 1
                i7 = 1

              ElseIf BlkIns = 2 Or BlkIns = 3 Or BlkIns2 = 1 Or BlkIns2 = 4 Or BlkIns2 = 5 Or BlkIns2 = 8 Then
                l1 = 1
                i7 = -1
              Else
                l1 = -1
                i7 = 1
              End If

            End If

            'Drehung
            Dim TF As Boolean = 0

            If BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Or BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then

              TF = 1

            End If

            Dim i19 As Double
            Dim i122 As Double

            i19 = 0
            i122 = 0

            'x direction offset at Label
            If E101 <> 0 And E104 <> 0 And E105 = "Z" Then
              ' With E94 = 50, E101 = 10 and E106 = 2.5, dir 3 gives i19 = 17.5. dir 2 without TF
              ' gives 10 - 25 = -15.
              If dir = 3 Or dir = 2 And TF = True Then
                Dim aa15 As Double
                aa15 = E101 + E104

                i19 = E94 / 2 - E101 + E106

              ElseIf dir = 1 Then
                Dim aa18 As Double
                aa18 = E101 + E104

                i19 = (aa18 - E94) / 2

              ElseIf dir = 2 And TF = 0 Then
                Dim aa18 As Double
                aa18 = E101 + E104

                i19 = E101 - E94 / 2

              End If
            End If

            Dim Direc As Boolean = True

            If (E105 = "T" And E95 = "20") Or (E105 = "L") Or (E105 = "U") Or (E105 = "R" And E95 = "20") Or (E105 = "UO" Or E105 = "LO") Or (E105 = "HS" And E95 = "20") _
           Or (E105 = "HS" And E95 = "30") Or (E105 = "HS" And E95 = "80") _
           Or (E105 = "US" Or E105 = "ZH") Then
              Direc = False

              ' Unlike the horizontal case, dir 2 without TF gets the negated offset, so 27.5
              ' becomes -27.5.
              If dir = 3 Or dir = 2 And TF = True Then
                i19 = E106 + E94 / 2
              ElseIf dir = 2 And TF = 0 Then
                i19 = -(E106 + E94 / 2)
              End If

            ElseIf (E105 = "LX" And E95 = "20") Or (E105 = "HS" And E95 = "21") Then

              If TF <> True And dir <> 3 Then
                i19 = i19 - E106 - E94 / 2 + E104
              Else
                i19 = i19 + E94 / 2 + E106 - E104
              End If

            ElseIf E105 = "LX" And E95 = "30" Then

              If TF <> True And dir <> 3 Then
                i19 = E104 - E94 / 2

              Else
                i19 = E94 / 2 - E104
              End If

            End If

            If BlkIns2 = 5 Or BlkIns2 = 6 Or BlkIns2 = 7 Or BlkIns2 = 8 Then

            End If

            If (E105 = "VKT" And E95 = "30") Or (E105 = "VKT" And E95 = "10") Or (E105 = "F" And E95 = "0") Then

            End If

            Dim FX As Double = 0
            Dim FY As Double = 0

            If CheckBox_zentrieren.Checked = False Then
              If dir = 2 Then
                FX = E94 / 2
                FY = (E95a / 2)
              ElseIf dir = 3 Then
                FX = -(E94 / 2)
                FY = -(E95a / 2)
              End If
            End If

            Dim B5 As Double
            B5 = 0

            ' B5 is twice the field height, and only for dir 2. In modes 5 to 8 it is added for 5
            ' and 6 and subtracted for 7 and 8. For example, a height of 30 gives B5 = 60, and
            ' mode 5 moves X by -15 - i122 + FY + 60.
            If dir = 2 Then
              B5 = 2 * E95a
            End If

            If bData(10) >= 230 And bData(10) <= 310 Or bData(10) >= 320 And bData(10) <= 360 Or bData(10) >= 0 And bData(10) <= 40 Then
              If dir = 3 Then

              ElseIf dir = 2 Then

                If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Then
                  If Direc <> True Then
                    i19 = -(E106 + E94 / 2)
                  End If
                ElseIf BlkIns = 5 Or BlkIns = 6 Then
                  i122 = E95a
                ElseIf BlkIns = 7 Or BlkIns = 8 Then
                  i122 = -E95a
                End If
              End If

              If BlkIns = 1 Then
                IPx(0) = IPx(0) + i19 + FX
              ElseIf BlkIns = 2 Then
                IPx(0) = IPx(0) - i19 + FX
              ElseIf BlkIns = 3 Then
                IPx(1) = IPx(1) + E95a
                IPx(0) = IPx(0) + i19 + FX
              ElseIf BlkIns = 4 Then
                IPx(1) = IPx(1) + E95a
                IPx(0) = IPx(0) - i19 + FX
              ElseIf BlkIns = 5 Then
                IPx(1) = IPx(1) + (E94 / 2) - i19
                IPx(0) = IPx(0) - E95a / 2 - i122 + FY + B5
              ElseIf BlkIns = 6 Then
                IPx(1) = IPx(1) + (E94 / 2) + i19
                IPx(0) = IPx(0) - E95a / 2 - i122 + FY + B5
              ElseIf BlkIns = 7 Then
                IPx(1) = IPx(1) + (E94 / 2) - i19
                IPx(0) = IPx(0) + E95a / 2 - i122 + FY - B5
              ElseIf BlkIns = 8 Then
                IPx(1) = IPx(1) + (E94 / 2) + i19
                IPx(0) = IPx(0) + E95a / 2 - i122 + FY - B5
              End If

            Else
              If dir = 2 Then

                If BlkIns2 = 1 Or BlkIns2 = 2 Or BlkIns2 = 3 Or BlkIns2 = 4 Then
                  If Direc <> True Then
                    i19 = -(E106 + E94 / 2)
                  End If
                ElseIf BlkIns2 = 5 Or BlkIns2 = 6 Then
                  i122 = 0

                ElseIf BlkIns2 = 7 Or BlkIns2 = 8 Then
                  i122 = 0
                End If
              End If


              ' The BlkIns2 modes 5 to 8 use half of B5, so dir 2 moves X by one field height less
              ' than the BlkIns table does.
              If BlkIns2 = 1 Then
                IPx(1) = IPx(1)
                IPx(0) = IPx(0) + i19 + FX
              ElseIf BlkIns2 = 2 Then
                IPx(1) = IPx(1)
                IPx(0) = IPx(0) - i19 + FX
              ElseIf BlkIns2 = 3 Then
                IPx(1) = IPx(1) - E95a
                IPx(0) = IPx(0) + i19 + FX
              ElseIf BlkIns2 = 4 Then
                IPx(1) = IPx(1) - E95a
                IPx(0) = IPx(0) - i19 + FX
              ElseIf BlkIns2 = 5 Then
                IPx(0) = IPx(0) - E95a / 2 + B5 / 2 + FY
                IPx(1) = IPx(1) - E94 / 2 + i122 + i19
              ElseIf BlkIns2 = 6 Then
                IPx(0) = IPx(0) - E95a / 2 + B5 / 2 + FY
                IPx(1) = IPx(1) - E94 / 2 + i122 - i19
              ElseIf BlkIns2 = 7 Then
                IPx(0) = IPx(0) + E95a / 2 - B5 / 2 + FY
                IPx(1) = IPx(1) - E94 / 2 - i122 + i19
              ElseIf BlkIns2 = 8 Then
                IPx(0) = IPx(0) + E95a / 2 - B5 / 2 + FY
                IPx(1) = IPx(1) - E94 / 2 - i122 - i19
              End If
            End If


            ' As in the horizontal case, the point goes back to world coordinates unless bksw is
            ' set, then the block is inserted.
            If bksw = 0 Then

              ' ** BKS Hauptkoord -> Weltkoord
              IPx = myDoc.Utility.TranslateCoordinates(IPx, BricscadDb.AcCoordinateSystem.acUCS, BricscadDb.AcCoordinateSystem.acWorld, 0)

            End If
            InsertBlockSection(DrawingName, IPx, Winkel, i7, l1)

          End If
        Else

        End If

      End If

    Next

    ' Dimensions are drawn only for more than one row with the box checked. They use the last
    ' row's bData and Px, which may by now hold UCS values.
    If Objlist.Count > 1 Then
      If chkDimensions.Checked = True Then
        Dimensions(bData, Px)
      End If
    End If

    ' And binds before Or, so this runs when dimensions are off, or when there is a single row
    ' that is not glass. BKSWinkel is treated as degrees on entry.
    If chkDimensions.Checked = False Or (Objlist.Count = 1) And (bData(1)(0) & bData(1)(1)) = "GL" = False Then

      'maßlinienwinkel

      BKSWinkel = Trigo.DegToRad(BKSWinkel)

    End If

  End Sub

End Class
