' Places a glass infill and draws a section line with two labels in the active BricsCAD drawing.
' Glassinsert reads the glazing data and a semicolon list of five profile values. It stores their
' sum in the shared gltotal, builds two end points from the section insertion data and the
' alignment flags, and passes them to clsGlazing.GlasEinf; Glassinsert2 only sets gltotal.
' SchnittLinieZeichnen draws the polyline, opens a new group in AcGruppe and calls GetText, which
' works out a text height and calls BeschriftungEinfuegen; that method appends its label blocks to
' AcGruppe, so it depends on the group just made. Paired TextChanged handlers keep the label boxes
' in step, guarded by the shared xUpdate flag.
Imports BricscadApp
Imports BricscadDb
Imports System
Imports System.Math
Imports System.Convert


Partial Public Class clsSection

    Inherits System.Windows.Forms.UserControl


#Region "Glasfuellung einstellen"


    ''' <summary>
    ''' Oglass holds, by index, an unused height text, the horizontal length ra, the vertical length
    ''' strd and the profile list. ra and strd are converted implicitly from String, so non-numeric
    ''' text throws here. PX may be rewritten in place below, and the caller sees that because
    ''' arrays are references even when passed ByVal. Ipblock shifts the middle point in x and, when
    ''' bottom-aligned, the vertical segment in y.
    ''' </summary>
    Private Sub Glassinsert(ByVal Oglass() As String, ByVal PX() As Double, ByVal Ipblock() As Double)
        Dim gh_total As String = Oglass(0)
        Dim ra As Double = Oglass(1)
        Dim strd As Double = Oglass(2)

        Dim pr As String
        If Not Oglass(3) = "" Then
            pr = Oglass(3)
        Else
            ' An empty profile entry falls back to this default list, which sums to 24.
            pr = "5;14;5;0;0"
        End If

        'check and get threshold
        Dim [when] As String = m_str_Parameters(0, 10)

        Dim threshold As Double = 0.0
        If Not [when] = "" Then
            threshold = Convert.ToDouble([when])
        End If

        Dim middle(1) As Double
        Dim P(2) As Double
        Dim P1(2) As Double
        Dim p2(2) As Double
        Dim p3(2) As Double

        Dim [to] As Object = Nothing
        Dim zfs As Double = 0.0
        Dim zfl As Double = 0.0
        Dim zfr As Double = 0.0
        Dim zfo As Double = 0.0
        Dim zfu As Double = 0.0

        ' Only an element that finds PX not yet turned (bwd 1) turns it to UCS, and bwd rises.
        If bksw = False And bwd = 1 Then
            bwd = bwd + 1
            Dim pz(2) As Double
            pz = myDoc.Utility.TranslateCoordinates(PX, AcCoordinateSystem.acWorld, AcCoordinateSystem.acUCS, 0)
            pz(0) = Math.Round(pz(0), 4)
            pz(1) = Math.Round(pz(1), 4)

            pz(0) = Math.Round(pz(0), 4)
            pz(1) = Math.Round(pz(1), 4)

            ' Only x and y are written back, so PX keeps its z. Because bwd is now 2, later calls
            ' use these UCS values without translating again.
            PX(0) = pz(0)
            PX(1) = pz(1)

        End If


        'check prasse
        If pr = "" Then
        Else
            Dim value As String = ""
            ' Mid is 1-based while IndexOf is 0-based, so a length of IndexOf takes the text
            ' before the first semicolon, and a start of IndexOf + 2 skips past it. For
            ' "5;14;5;0;0" this gives zfs 5, zfl 14, zfr 5, zfo 0 and zfu 0 in turn; a non-numeric
            ' field stays 0. With fewer than four semicolons IndexOf returns -1 and Mid throws on
            ' the negative length.
            value = Mid(pr, 1, pr.IndexOf(";"))
            If IsNumeric(value) Then zfs = Convert.ToDouble(value)

            Dim ir As String = Mid(pr, pr.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfl = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfr = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfo = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = ir
            If IsNumeric(value) Then zfu = Convert.ToDouble(value)
        End If


        ' set the prasse to glass
        gltotal = zfs + zfl + zfr + zfo + zfu


        Dim bh, a, ld, dd As Double

        bh = 0.0

        ' With centre alignment, bh becomes half the Pa5 size of the last element whose Pa8 code
        ' is 20 or 30; otherwise it stays 0. Only the branch without bottom alignment uses bh.
        If CentreAlign = True Then

            For j As Integer = 0 To ObjectList.Count - 1
                If (Pa8(j) = 30 Or Pa8(j) = 20) Then
                    bh = Pa5(j)
                    bh = bh / 2.0
                End If
            Next


        End If

        Dim ZQb, ZQh As String  'Querschnittbreite, Querschnitthoehe

        ZQb = Pa4(0)
        ZQh = Pa5(0)


        Dim zbquer, zhquer As Double

        zbquer = 0.0
        zhquer = 0.0

        If ZQb <> "" Then zbquer = Convert.ToDouble(ZQb)
        If ZQh <> "" Then zhquer = Convert.ToDouble(ZQh)


        ' middle is the insertion point from bData, shifted in x by Ipblock(0). It fixes the x of
        ' the horizontal segment and the y base of the vertical one.
        middle(0) = bData(13) + Convert.ToDouble(Ipblock(0))
        middle(1) = bData(14)


        middle(0) = Math.Round(middle(0), 4)
        middle(1) = Math.Round(middle(1), 4)

        ld = 0
        ' ld takes Pa5 of the last element with Pa8 code 10, or stays 0 if there is none.
        For j As Integer = 0 To ObjectList.Count - 1
            If Pa8(j) = 10 Then ld = Pa5(j)
        Next

        ' Bottom alignment: P and P1 form a horizontal segment ra long. It is offset in y from PX
        ' by gltotal plus ld when sect is set, or by the threshold otherwise, with the sign
        ' following SLDirections.
        If BottomAlign = True Then

            P(0) = middle(0)


            If SL = True Then
                If SLDirections = True Then
                    If sect = True Then
                        ' BlkIns 5 to 8 instead move the point above PX by ld plus threshold. Any
                        ' BlkIns outside 0 to 8 leaves P(1) at 0.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Or BlkIns = 0 Then
                            P(1) = PX(1) - (gltotal + ld)
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Then
                            P(1) = PX(1) + (ld + threshold)
                        End If


                    Else
                        P(1) = PX(1) + threshold
                    End If

                Else
                    If sect = True Then
                        ' For example, PX(1) 100, gltotal 24 and ld 60 give P(1) 184.
                        P(1) = PX(1) + (gltotal + ld)
                    Else
                        P(1) = PX(1) - threshold
                    End If

                End If
            Else
                If SLDirections = True Then
                    If sect = True Then
                        P(1) = PX(1) - (gltotal + ld)
                    Else
                        P(1) = PX(1) + threshold
                    End If

                Else
                    If sect = True Then
                        P(1) = PX(1) + (gltotal + ld)
                    Else
                        P(1) = PX(1) - threshold
                    End If
                End If

            End If


            P(2) = 0

            P(0) = Math.Round(P(0), 4)
            P(1) = Math.Round(P(1), 4)
            P(2) = Math.Round(P(2), 4)


            P1(0) = P(0) + ra
            P1(1) = P(1)
            P1(2) = 0

            P1(0) = Math.Round(P1(0), 4)
            P1(1) = Math.Round(P1(1), 4)
            P1(2) = Math.Round(P1(2), 4)


            ' p2 and p3 form a vertical segment strd long at an x offset from PX(0). When
            ' SLDirections is False, both sect cases give the same x.
            If SLDirections = True Then
                If sect = True Then
                    p2(0) = PX(0) + threshold + gltotal
                Else
                    p2(0) = PX(0) + threshold
                End If

            Else
                If sect = True Then
                    p2(0) = PX(0) - (ld + threshold)
                Else
                    p2(0) = PX(0) - (ld + threshold)
                End If

            End If
            ' For example, middle(1) 0, strd 50 and Ipblock(1) 10 put p2 at y 60 and p3 at y 10.
            p2(1) = middle(1) + strd + Ipblock(1)
            p2(2) = 0

            p2(0) = Math.Round(p2(0), 4)
            p2(1) = Math.Round(p2(1), 4)
            p2(2) = Math.Round(p2(2), 4)


            p3(0) = p2(0)
            p3(1) = middle(1) + Ipblock(1)
            p3(2) = 0

            p3(0) = Math.Round(p3(0), 4)
            p3(1) = Math.Round(p3(1), 4)
            p3(2) = Math.Round(p3(2), 4)


        Else

            P(0) = middle(0)

            ' Without bottom alignment, the offsets also include bh, and the vertical segment
            ' ignores Ipblock(1).
            If SLDirections = True Then
                If sect = True Then
                    P(1) = PX(1) - (bh + ld + gltotal)
                Else
                    ' For example, PX(1) 500, bh 40, ld 60 and threshold 5 give P(1) 405.
                    P(1) = PX(1) - (bh + ld) + threshold
                End If
            Else
                If sect = True Then
                    P(1) = PX(1) + (bh + ld + gltotal)
                Else
                    P(1) = PX(1) + (bh + ld - threshold)
                End If
            End If

            P(2) = 0

            P(0) = Math.Round(P(0), 4)
            P(1) = Math.Round(P(1), 4)
            P(2) = Math.Round(P(2), 4)

            P1(0) = P(0) + ra
            P1(1) = P(1)
            P1(2) = 0

            P1(0) = Math.Round(P1(0), 4)
            P1(1) = Math.Round(P1(1), 4)
            P1(2) = Math.Round(P1(2), 4)


            If SLDirections = True Then
                p2(0) = PX(0) - (bh - threshold)
            Else
                p2(0) = PX(0) + bh - threshold
            End If
            p2(1) = middle(1) + strd
            p2(2) = 0

            p2(0) = Math.Round(p2(0), 4)
            p2(1) = Math.Round(p2(1), 4)
            p2(2) = Math.Round(p2(2), 4)

            p3(0) = p2(0)
            p3(1) = middle(1)
            p3(2) = 0

            p3(0) = Math.Round(p3(0), 4)
            p3(1) = Math.Round(p3(1), 4)
            p3(2) = Math.Round(p3(2), 4)
        End If


        Dim gc As New clsGlazing
        Dim obj As Object = Nothing

        ' The points were built in UCS terms, so they go back to world coordinates before
        ' GlasEinf. When bksw is set, no translation is done in either direction.
        If bksw = False Then
            P = myDoc.Utility.TranslateCoordinates(P, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
            P1 = myDoc.Utility.TranslateCoordinates(P1, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
            p2 = myDoc.Utility.TranslateCoordinates(p2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
            p3 = myDoc.Utility.TranslateCoordinates(p3, AcCoordinateSystem.acUCS, AcCoordinateSystem.acWorld, 0)
        End If

        ' SL selects the horizontal pair P/P1, otherwise the vertical pair p2/p3. SLDirections
        ' reverses the order in which the two points are passed.
        If SL = True Then
            If SLDirections = True Then
                obj = gc.GlasEinf(P, P1, pr, 0, 0)
            Else
                obj = gc.GlasEinf(P1, P, pr, 0, 0)
            End If
        Else
            If SLDirections = True Then
                obj = gc.GlasEinf(p2, p3, pr, 0, 0)
            Else
                obj = gc.GlasEinf(p3, p2, pr, 0, 0)
            End If

        End If
        [to] = obj

        gc = Nothing

    End Sub

    ''' <summary>
    ''' Parses the profile list exactly as Glassinsert does and sets only the shared gltotal. It
    ''' draws nothing and ignores PX and the other Oglass entries.
    ''' </summary>
    Private Sub Glassinsert2(ByVal Oglass() As String, ByVal PX() As Double)
        Dim gh_total As String = Oglass(0)
        Dim ra As Double = Oglass(1)
        Dim strd As Double = Oglass(2)

        Dim pr As String
        If Not Oglass(3) = "" Then
            pr = Oglass(3)
        Else
            pr = "5;14;5;0;0"
        End If



        Dim middle(1) As Double
        Dim P(2) As Double
        Dim P1(2) As Double
        Dim p2(2) As Double
        Dim p3(2) As Double

        Dim zfs As Double = 0.0
        Dim zfl As Double = 0.0
        Dim zfr As Double = 0.0
        Dim zfo As Double = 0.0
        Dim zfu As Double = 0.0



        'check prasse
        If pr = "" Then
        Else
            Dim value As String = ""
            value = Mid(pr, 1, pr.IndexOf(";"))
            If IsNumeric(value) Then zfs = Convert.ToDouble(value)

            Dim ir As String = Mid(pr, pr.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfl = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfr = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = Mid(ir, 1, ir.IndexOf(";"))
            If IsNumeric(value) Then zfo = Convert.ToDouble(value)

            ir = Mid(ir, ir.IndexOf(";") + 2)
            value = ir
            If IsNumeric(value) Then zfu = Convert.ToDouble(value)
        End If


        ' set the prasse to glass
        gltotal = zfs + zfl + zfr + zfo + zfu
    End Sub

    ''' <summary>
    ''' Pltlist is a flat coordinate list passed straight to AddPolyline. Nothing happens unless
    ''' CheckBox1_Y_N is checked.
    ''' </summary>
    Private Sub SchnittLinieZeichnen(ByVal Pltlist() As Double)

        If CheckBox1_Y_N.Checked = True Then
            Dim sname As String = "Punkt"
            Dim Polyline As AcadPolyline = Nothing
            Dim tempItem() As AcadEntity = New AcadEntity(0) {}
            Dim l As AcadLayer = Nothing
            Dim ac As Short = Pltlist.Length - 1
            Dim name As Object
            Err.Clear()

            ' The polyline goes into whichever space is active, the same test
            ' BeschriftungEinfuegen uses when it inserts the labels.
            If myDoc.ActiveSpace = AcActiveSpace.acModelSpace Then         'AcSpaceModel
                    Polyline = myDoc.ModelSpace.AddPolyline(Pltlist)
                Else
                    Polyline = myDoc.PaperSpace.AddPolyline(Pltlist)
                End If

                'if layer VI_CENT doesn't exist, create it
                Try        ' Get VI_CENT 
                    ' Layers.Item throws when the layer is missing, and that exception is what
                    ' triggers creating it with colour 133 and linetype CENTER2.
                    l = myDoc.Layers.Item("VI_CENT")
                Catch ex As Exception ' Create Layer VI_CENT 
                    Try
                        l = myDoc.Layers.Add("VI_CENT")
                        l.color = 133
                        l.Linetype = "CENTER2"
                    Catch ex2 As Exception
                        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                    End Try
                End Try

                Polyline.Layer = "VI_CENT"

                Try
                    ' The USERI1 system variable acts as a running counter, so each call names its
                    ' group SN, the counter, an underscore and a yyMMddHHmmss timestamp. If this
                    ' step fails, AcGruppe keeps whatever group it held before.
                    name = myDoc.GetVariable("USERi1")
                    myDoc.SetVariable("USERi1", name + 1)
                    AcGruppe = myDoc.Groups.Add("SN" & name & "_" & Format$(Now, "yyMMddHHmmss").ToString)
                Catch ex As Exception
                    MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                End Try


                ' The labels added through GetText are appended to this same group, so the line
                ' and its labels stay together.
                tempItem(0) = Polyline
                AcGruppe.AppendItems(tempItem)
                AcGruppe.Update()

                'Beschriftung einsetzen
                GetText()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' TH is the height from GetText, and T1 and T2 go into the first attribute of the two label
    ''' blocks. Both blocks are appended to AcGruppe, so a group must already exist.
    ''' </summary>
    Private Sub BeschriftungEinfuegen(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double)
        Dim iblock As AcadBlockReference = Nothing
        Dim iblock2 As AcadBlockReference = Nothing
        Dim sname1 As String = ""
        Dim sname2 As String = ""
        Dim sp As Short, sph As Double
        Dim attList, attList2 As Object
        Dim tempItem() As AcadEntity = New AcadEntity(1) {}
        Dim LayText As AcadLayer = Nothing
        sph = TH
        sp = myDoc.Blocks.Count

        ' In paper space a non-empty Text3 gives the height directly and ignores the scale factor
        ' GetText applied. The "." is replaced with the culture's separator, so "2.5" parses as 2.5 under
        ' a comma culture. Text3 in the form is rewritten as well.
        If myDoc.ActiveSpace = AcActiveSpace.acPaperSpace And Not Text3.Text = "" Then
            Dim DecimalSep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Text3.Text = Replace(Text3.Text, ".", DecimalSep)
            sph = CDbl(Text3.Text)
        End If


        ' The net effect is that with SL set, SLDirections equals RadioButton_H_down; otherwise it
        ' equals RadioButton_V_links.
        If SL = True Then
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked Then SLDirections = True
            If RadioButton_H_down.Checked And Not RadioButton_V_links.Checked Then SLDirections = True
            If Not RadioButton_H_down.Checked And RadioButton_V_links.Checked Then SLDirections = False
            If Not RadioButton_H_down.Checked And Not RadioButton_V_links.Checked Then SLDirections = False

        Else
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked Then SLDirections = True
            If RadioButton_H_down.Checked And Not RadioButton_V_links.Checked Then SLDirections = False
            If Not RadioButton_H_down.Checked And RadioButton_V_links.Checked Then SLDirections = True
            If Not RadioButton_H_down.Checked And Not RadioButton_V_links.Checked Then SLDirections = False
        End If

        Try
            ' With SL set, SLDirections picks SB_L/SB_R or SB_L1/SB_R1, the same for ind 0 and 1.
            ' Any other ind leaves both names empty, and vLnR False swaps the two.
            If SL = True Then 'Senkrechte
                If SLDirections = True Then
                    If ind = 0 Then
                        sname1 = "SB_L.dwg"
                        sname2 = "SB_R.dwg"
                    End If
                End If
                If Not SLDirections = True Then
                    If ind = 0 Then
                        sname1 = "SB_L1.dwg"
                        sname2 = "SB_R1.dwg"
                    End If
                End If
                If SLDirections = True Then
                    If ind = 1 Then
                        sname1 = "SB_L.dwg"
                        sname2 = "SB_R.dwg"
                    End If
                End If
                If Not SLDirections = True Then
                    If ind = 1 Then
                        sname1 = "SB_L1.dwg"
                        sname2 = "SB_R1.dwg"
                    End If
                End If

                If Not vLnR Then
                    Dim s1 As String = sname1
                    Dim s2 As String = sname2
                    sname1 = s2
                    sname2 = s1
                End If

            End If
            ' Without SL the choice depends only on ind: 0 gives SB_O/SB_U and 1 gives
            ' SB_O1/SB_U1, whatever SLDirections is. vOnU False swaps them.
            If Not SL = True Then 'Waagerechte
                If SLDirections = True Then
                    If ind = 1 Then
                        sname1 = "SB_O1.dwg"
                        sname2 = "SB_U1.dwg"
                    End If
                End If
                If Not SLDirections = True Then
                    If ind = 1 Then
                        sname1 = "SB_O1.dwg"
                        sname2 = "SB_U1.dwg"
                    End If
                End If
                If SLDirections = True Then
                    If ind = 0 Then
                        sname1 = "SB_O.dwg"
                        sname2 = "SB_U.dwg"
                    End If
                End If
                If Not SLDirections = True Then
                    If ind = 0 Then
                        sname1 = "SB_O.dwg"
                        sname2 = "SB_U.dwg"
                    End If
                End If

                If Not vOnU Then
                    Dim tmp1 As String = sname1
                    Dim tmp2 As String = sname2
                    sname1 = tmp2
                    sname2 = tmp1
                End If
            End If

        Catch

        End Try


        ' sname1 goes at PT and sname2 at SP2, both scaled by sph in x and y. Model space uses
        ' rotation BKSWinkel, paper space 0.
        If myDoc.ActiveSpace = AcActiveSpace.acModelSpace Then
            iblock = myDoc.ModelSpace.InsertBlock(PT, sname1, sph, sph, 1.0, BKSWinkel)
            iblock2 = myDoc.ModelSpace.InsertBlock(SP2, sname2, sph, sph, 1.0, BKSWinkel)
        Else
            iblock = myDoc.PaperSpace.InsertBlock(PT, sname1, sph, sph, 1.0, 0)
            iblock2 = myDoc.PaperSpace.InsertBlock(SP2, sname2, sph, sph, 1.0, 0)
        End If

        Try
            ' As with VI_CENT, a missing layer makes Item throw, and the layer is then created
            ' with colour 121.
            LayText = myDoc.Layers.Item("VI_TEXT")
        Catch ex As Exception
            LayText = myDoc.Layers.Add("VI_TEXT")
            LayText.color = 121
            LayText.Linetype = "Continuous"
        End Try

        iblock.Layer = "VI_TEXT"
        iblock2.Layer = "VI_TEXT"

        iblock.Update()
        iblock2.Update()

        ' GetAttributes returns an array and only index 0 is written, so each label block needs at
        ' least one attribute.
        attList = iblock.GetAttributes
        attList2 = iblock2.GetAttributes
        attList(0).TextString = T1
        attList2(0).TextString = T2

        tempItem(0) = iblock
        tempItem(1) = iblock2

        iblock.Update()
        iblock2.Update()

        ' Joins both labels to the group opened in SchnittLinieZeichnen.
        AcGruppe.AppendItems(tempItem)

    End Sub

    Private Sub Schnittbezeichnung(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double, ByVal Px() As Double)

    End Sub

    ''' <summary>
    ''' Gathers the label texts for the current ind and a scaled text height, then hands them to
    ''' BeschriftungEinfuegen.
    ''' </summary>
    Private Sub GetText()
        Dim ah As String = ""
        Dim al As String = ""
        Dim sph As Double = 3.0

        If myDoc.ActiveSpace = AcActiveSpace.acModelSpace Then
        End If


        Dim fak, faktor, dimscale, headerfaktor As Double
        Dim textfaktor As Double


        ' ACADVER is compared as a number. Newer versions scale by the annotation scale, older
        ' ones by DIMSCALE. For example, CANNOSCALEVALUE 0.02 gives fak 50, so the default height
        ' is 7 * 50 = 350.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            fak = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            fak = 1.0 * myDoc.GetVariable("DIMSCALE")
        End If

        sph = 7 * fak

        ' ind 0 and 1 select the two text-box pairs; any other value leaves both texts empty.
        Select Case ind
            Case 0
                ah = _Text1_0.Text
                al = _Text2_0.Text
            Case 1
                ah = _Text1_1.Text
                al = _Text2_1.Text
        End Select

        ' Text3 is an unscaled height, so 2.5 with fak 50 gives 125. If it does not parse, it is
        ' reset to 7 and sph keeps the default 7 * fak.
        If Not Text3.Text = "" Then
            Try
                Dim fw As Double = Convert.ToDouble(Text3.Text)

                sph = fw * fak
            Catch fx As Exception
                Text3.Text = "7"
            End Try

        End If

        BeschriftungEinfuegen(ah, al, sph)

    End Sub

    ''' <summary>
    ''' Handles both Text1 boxes. xUpdate blocks re-entry: UpdateText1 sets the other boxes, which
    ''' raises TextChanged again, and those events are ignored until the flag clears. A change here
    ''' also overwrites both Text2 boxes.
    ''' </summary>
    Private Sub _Text1_0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Text1_0.TextChanged, _Text1_1.TextChanged
        If xUpdate = False Then
            xUpdate = True
            UpdateText1(sender.text)
        End If
    End Sub


    Private Sub UpdateText1(ByVal Txt1 As String)
        _Text1_0.Text = Txt1
        _Text1_1.Text = Txt1
        _Text2_0.Text = Txt1
        _Text2_1.Text = Txt1
        ' The flag is cleared last, so the events raised by the four assignments above hit the
        ' guard and do nothing.
        xUpdate = False
    End Sub

    ''' <summary>
    ''' Uses the same guard for the Text2 boxes, which copy only to each other and leave the Text1
    ''' boxes untouched.
    ''' </summary>
    Private Sub _Text2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Text2_0.TextChanged, _Text2_1.TextChanged
        If xUpdate = False Then
            xUpdate = True
            UpdateText2(sender.text)
        End If
    End Sub

    Private Sub UpdateText2(ByVal Txt1 As String)
        _Text2_0.Text = Txt1
        _Text2_1.Text = Txt1
        xUpdate = False
    End Sub

End Class
