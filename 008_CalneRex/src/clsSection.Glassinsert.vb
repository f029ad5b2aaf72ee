' Places a glass pane into the drawing from profile and section data, and draws a section line
' with two labelled end markers as one named group. Glassinsert parses the five-part glazing
' string into the shared total gltotal. It then builds a start and end point for the pane in UCS
' from PX, the block data and the post list, and hands the pair to clsGlazing.GlasEinf in world
' coordinates; Glassinsert2 only refreshes gltotal. SchnittLinieZeichnen draws the polyline and
' creates the group in AcGruppe, then calls GetText, which works out the text height and passes it
' to BeschriftungEinfuegen; that method inserts the two marker blocks into the same group, so the
' group must exist first. The TextChanged handlers keep the label text boxes in step, guarded by
' the xUpdate flag.
Imports System.Math
Imports System.Windows.Forms
Imports GcadVbaLib
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Text3 holds the label height typed by the user; _Text1_0 and _Text2_0 hold the two end
    ''' labels used when ind is 0.
    ''' </summary>
    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents _Text2_0 As System.Windows.Forms.TextBox
    Public WithEvents _Text1_0 As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Oglass carries type, width, height and glazing build string. PX is the reference point and
    ''' may be rewritten in place in UCS. Ipblock(0) and Ipblock(1) add x and y offsets to the block
    ''' base point. Besides setting gltotal, the effect is the pane that GlasEinf inserts.
    ''' </summary>
    Private Sub Glassinsert(ByVal Oglass() As String, ByVal PX() As Double, ByVal Ipblock() As Double)

        Dim glass As clsGlazing

        Dim Typ As String = Oglass(0)
        Dim glasbreit As Double = Oglass(1)
        Dim glashoehe As Double = Oglass(2)
        Dim strGlas As String
        ' An empty glazing string falls back to the default five-field build, so the parse below
        ' always sees text.
        If Oglass(3) <> "" Then
            strGlas = Oglass(3)
        Else
            strGlas = "5;14;5;0;0"
        End If

        'Profilparameter lesen

        Dim lrand As String
        Dim smpblock(1) As Double
        Dim xpblock(2) As Double
        Dim xpblock2(2) As Double
        Dim ypblock(2) As Double
        Dim ypblock2(2) As Double

        ' Column 10 of the first parameter row is an edge offset; an empty entry counts as zero,
        ' otherwise the string is converted implicitly to Double.
        lrand = m_str_Parameters(0, 10)
        Dim lrandB As Double = 0
        If lrand <> "" Then lrandB = lrand


        '*************************************
        Dim ioblock As Object = Nothing


        Dim L1 As Double
        Dim L2 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim B3 As Double
        Dim glassinfo As String
        Dim glassrest As String
        If bksw = False And bwd = 1 Then

            ' When bksw is False, PX is converted into the current UCS and written back into the
            ' caller's array, because array elements are shared even ByVal, and bwd rises so that
            ' no later element converts it again. All offsets below are in UCS and are turned back
            ' into world coordinates before insertion.
            bwd = bwd + 1
            Dim PX2() As Double
            ReDim PX2(2)
            PX2 = myDoc.Utility.TranslateCoordinates(PX, GcCoordinateSystem.gcWorld, GcCoordinateSystem.gcUCS, 0)
            PX2(0) = Round(PX2(0), 4)
            PX2(1) = Round(PX2(1), 4)

            PX2(0) = Round(PX2(0), 4)
            PX2(1) = Round(PX2(1), 4)

            PX(0) = PX2(0)
            PX(1) = PX2(1)
        End If


        If strGlas = "" Then
        Else

            ' Mid is 1-based while IndexOf is 0-based, so Mid(s,1,IndexOf) takes the text before
            ' the first semicolon and Mid(s,IndexOf+2) the text after it. For "5;14;5;0;0" this
            ' yields L1=5, L2=14, B1=5, B2=0 and B3=0. A field that is not numeric stays 0, and
            ' the string is expected to hold five fields.
            glassinfo = ""
            glassinfo = Mid(strGlas, 1, strGlas.IndexOf(";"))
            If IsNumeric(glassinfo) Then L1 = glassinfo
            glassrest = Mid(strGlas, strGlas.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then L2 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then B1 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then B2 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)

            glassinfo = glassrest
            If IsNumeric(glassinfo) Then B3 = glassinfo

        End If

        ' gltotal is a shared field, so the offsets below and other members see the total build
        ' depth; with the default string it is 24.
        gltotal = (L1 + L2 + B1 + B2 + B3)

        Dim posPX As Double = 0.0
        'Lage des verdeckten Pfosten in X Richtung bestimmen
        If CentreAlign = True Then
            Dim i As Integer
            For i = 0 To ObjectList.Count - 1
                If Pa8(i) = 30 Or Pa8(i) = 20 Then ' Pbl-Pfosten
                    posPX = Pa5(i)
                    posPX = posPX / 2
                End If
            Next
        End If

        Dim pbloctoH As String
        Dim pbloctob As String
        pbloctoH = CStr(Pa4(0))
        pbloctob = CStr(Pa5(0))

        Dim pbloctoHd As Double = 0.0
        Dim pbloctobd As Double = 0.0

        If pbloctoH <> "" Then pbloctoHd = CStr(pbloctoH)
        If pbloctob <> "" Then pbloctobd = CStr(pbloctob)



        ' Base point of the pane: x from bData(13) plus the Ipblock x offset, y from bData(14).
        ' Both are rounded to four decimals, like every coordinate below.
        smpblock(0) = CDbl(bData(13)) + CDbl(Ipblock(0))
        smpblock(1) = bData(14)

        smpblock(0) = Round(smpblock(0), 4)
        smpblock(1) = Round(smpblock(1), 4)

        Dim Psl As Double = 0.0
        Dim i2 As Integer
        ' Psl takes the Pa5 value of the last entry whose Pa8 is 10, or 0 if there is none.
        For i2 = 0 To ObjectList.Count - 1
            If Pa8(i2) = 10 Then ' SL-Pfosten
                Psl = Pa5(i2)
            End If
        Next
        ' Bottom-aligned case: the horizontal pair (xpblock, xpblock2) runs from the base x across
        ' the glass width at a y derived from PX(1). The vertical pair (ypblock, ypblock2) stands
        ' at an x derived from PX(0) and spans the glass height above the base y plus Ipblock(1).
        If BottomAlign = True Then

            xpblock(0) = smpblock(0)


            ' Oblock 
            If SL = True Then
                If SLDirections = True Then
                    If sect = True Then
                        ' A BlkIns value outside 0 to 8 matches neither test and leaves xpblock(1)
                        ' at its initial 0.
                        If ((BlkIns = 1) Or (BlkIns = 2) Or (BlkIns = 3) Or (BlkIns = 4) Or (BlkIns = 0)) Then
                            xpblock(1) = PX(1) - (gltotal + Psl)
                        ElseIf ((BlkIns = 5) Or (BlkIns = 6) Or (BlkIns = 7) Or (BlkIns = 8)) Then
                            xpblock(1) = PX(1) + (Psl + lrandB)
                        End If
                    Else
                        xpblock(1) = PX(1) + lrandB
                    End If
                Else
                    If sect = True Then
                        xpblock(1) = PX(1) + (gltotal + Psl)
                    Else
                        xpblock(1) = PX(1) - lrandB
                    End If
                End If
            Else
                If SLDirections = True Then
                    If sect = True Then
                        xpblock(1) = PX(1) - (gltotal + Psl)
                    Else
                        xpblock(1) = PX(1) + lrandB
                    End If
                Else
                    If sect = True Then
                        xpblock(1) = PX(1) + (gltotal + Psl)
                    Else
                        xpblock(1) = PX(1) - lrandB
                    End If
                End If

            End If


            xpblock(2) = 0.0

            xpblock(0) = Round(xpblock(0), 4)
            xpblock(1) = Round(xpblock(1), 4)
            xpblock(2) = Round(xpblock(2), 4)

            ' The second horizontal point lies glasbreit further along x at the same y, so the
            ' pair spans exactly the glass width.
            xpblock2(0) = xpblock(0) + glasbreit
            xpblock2(1) = xpblock(1)
            xpblock2(2) = 0.0

            xpblock2(0) = Round(xpblock2(0), 4)
            xpblock2(1) = Round(xpblock2(1), 4)
            xpblock2(2) = Round(xpblock2(2), 4)

            ' U-block
            If SLDirections = True Then
                If sect = True Then
                    ypblock(0) = PX(0) + lrandB + gltotal
                Else
                    ypblock(0) = PX(0) + lrandB
                End If
            Else
                If sect = True Then
                    ypblock(0) = PX(0) - (Psl + lrandB)
                Else
                    ypblock(0) = PX(0) - (Psl + lrandB)
                End If
            End If


            ' The upper vertical point is glashoehe above the lower one, and both include the
            ' Ipblock y offset. For example, bData(14)=0, Ipblock(1)=10 and glashoehe=800 give 810
            ' and 10.
            ypblock(1) = smpblock(1) + glashoehe + Ipblock(1)
            ypblock(2) = 0.0

            ypblock(0) = Round(ypblock(0), 4)
            ypblock(1) = Round(ypblock(1), 4)
            ypblock(2) = Round(ypblock(2), 4)

            ypblock2(0) = ypblock(0)
            ypblock2(1) = smpblock(1) + Ipblock(1)
            ypblock2(2) = 0.0

            ypblock2(0) = Round(ypblock2(0), 4)
            ypblock2(1) = Round(ypblock2(1), 4)
            ypblock2(2) = Round(ypblock2(2), 4)
        Else

            ' Not bottom-aligned: the points have the same shape, but the offsets include posPX
            ' from the centre-alignment search, and the vertical pair has no Ipblock(1) term. For
            ' example, PX(1)=500, posPX=30, Psl=60 and gltotal=24 with SLDirections and sect True
            ' give 386.
            xpblock(0) = smpblock(0)
            If SLDirections = True Then
                If sect = True Then
                    xpblock(1) = PX(1) - (posPX + Psl + gltotal)
                Else
                    xpblock(1) = PX(1) - (posPX + Psl) + lrandB
                End If
            Else
                If sect = True Then
                    xpblock(1) = PX(1) + (posPX + Psl + gltotal)
                Else
                    xpblock(1) = PX(1) + (posPX + Psl - lrandB)
                End If
            End If


            xpblock(2) = 0.0

            xpblock(0) = Round(xpblock(0), 4)
            xpblock(1) = Round(xpblock(1), 4)
            xpblock(2) = Round(xpblock(2), 4)

            xpblock2(0) = xpblock(0) + glasbreit
            xpblock2(1) = xpblock(1)
            xpblock2(2) = 0.0

            xpblock2(0) = Round(xpblock2(0), 4)
            xpblock2(1) = Round(xpblock2(1), 4)
            xpblock2(2) = Round(xpblock2(2), 4)

            If SLDirections = True Then
                ypblock(0) = PX(0) - (posPX - lrandB)
            Else
                ypblock(0) = PX(0) + posPX - lrandB
            End If

            ypblock(1) = smpblock(1) + glashoehe

            ypblock(2) = 0.0

            ypblock(0) = Round(ypblock(0), 4)
            ypblock(1) = Round(ypblock(1), 4)
            ypblock(2) = Round(ypblock(2), 4)

            ypblock2(0) = ypblock(0)
            ypblock2(1) = smpblock(1)
            ypblock2(2) = 0.0


            ypblock2(0) = Round(ypblock2(0), 4)
            ypblock2(1) = Round(ypblock2(1), 4)
            ypblock2(2) = Round(ypblock2(2), 4)
        End If


        glass = New clsGlazing

        Dim ErGla As Object = Nothing

        ' The points were built in UCS to match the converted PX, so they are turned back into
        ' world coordinates before GlasEinf receives them.
        If bksw = False Then
            xpblock = myDoc.Utility.TranslateCoordinates(xpblock, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
            xpblock2 = myDoc.Utility.TranslateCoordinates(xpblock2, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
            ypblock = myDoc.Utility.TranslateCoordinates(ypblock, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
            ypblock2 = myDoc.Utility.TranslateCoordinates(ypblock2, GcCoordinateSystem.gcUCS, GcCoordinateSystem.gcWorld, 0)
        End If
        ' SL selects the horizontal pair, otherwise the vertical one. SLDirections chooses which
        ' end is passed first, so False reverses the direction of the pane.
        If SL = True Then

            If SLDirections = True Then
                ErGla = glass.GlasEinf(xpblock, xpblock2, strGlas, 0.0, 0.0)
            Else
                ErGla = glass.GlasEinf(xpblock2, xpblock, strGlas, 0.0, 0.0)
            End If
        Else

            'einsetzen U-Block
            If SLDirections = True Then
                ErGla = glass.GlasEinf(ypblock, ypblock2, strGlas, 0.0, 0.0)
            Else
                ErGla = glass.GlasEinf(ypblock2, ypblock, strGlas, 0.0, 0.0)
            End If
        End If

        ioblock = ErGla
        glass = Nothing

    End Sub
    ''' <summary>
    ''' Parses the glazing string exactly as Glassinsert does and only updates gltotal; no point is
    ''' computed and nothing is inserted.
    ''' </summary>
    Private Sub Glassinsert2(ByVal Oglass() As String, ByVal PX() As Double)

        Dim L1 As Double
        Dim L2 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim B3 As Double
        Dim strGlas As String
        Dim Typ As String = Oglass(0)
        Dim glasbreit As Double = Oglass(1)
        Dim glashoehe As Double = Oglass(2)

        If Oglass(3) <> "" Then
            strGlas = Oglass(3)
        Else
            strGlas = "5;14;5;0;0"
        End If

        Dim glassinfo As String
        Dim glassrest As String
        Dim smpblock(1) As Double
        Dim xpblock(2) As Double
        Dim ypblock(2) As Double
        Dim xpblock2(2) As Double

        Dim ypblock2(2) As Double
        If strGlas = "" Then
        Else

            glassinfo = ""
            glassinfo = Mid(strGlas, 1, strGlas.IndexOf(";"))
            If IsNumeric(glassinfo) Then L1 = glassinfo
            glassrest = Mid(strGlas, strGlas.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then L2 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then B1 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)
            glassinfo = Mid(glassrest, 1, glassrest.IndexOf(";"))
            If IsNumeric(glassinfo) Then B2 = glassinfo
            glassrest = Mid(glassrest, glassrest.IndexOf(";") + 2)

            glassinfo = glassrest
            If IsNumeric(glassinfo) Then B3 = glassinfo

        End If

        gltotal = (L1 + L2 + B1 + B2 + B3)
    End Sub
    ''' <summary>
    ''' Draws the section line only when CheckBox1_Y_N is ticked. Pltlist is the flat coordinate
    ''' list passed straight to AddPolyline in whichever space is active.
    ''' </summary>
    Private Sub SchnittLinieZeichnen(ByVal Pltlist() As Double)

        If CheckBox1_Y_N.Checked = True Then

            Dim strLoc As String
            strLoc = "Punkt"

            Dim oPlineObj As GcadPolyline = Nothing
            Dim oEnts(0) As GcadEntity
            Dim oLayer As GcadLayer = Nothing
            Dim iUBound As Short

            iUBound = Pltlist.Length - 1

            Err.Clear()
            If myDoc.ActiveSpace = GcadVbaLib.GcActiveSpace.gcModelSpace Then
                oPlineObj = myDoc.ModelSpace.AddPolyline(Pltlist)
            Else
                oPlineObj = myDoc.PaperSpace.AddPolyline(Pltlist)
            End If
            ' The line goes on layer VI_CENT, which is created with colour 133 and linetype
            ' CENTER2 on first use. If creation fails, a message is shown and the layer assignment
            ' below still runs.
            Try
                oLayer = myDoc.Layers.Item("VI_CENT")
            Catch ex As Exception
                Try
                    oLayer = myDoc.Layers.Add("VI_CENT")
                    oLayer.color = 133
                    oLayer.Linetype = "CENTER2"
                Catch ex2 As Exception
                    MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                End Try
            End Try
            oPlineObj.Layer = "VI_CENT"
            Try
                ' USERi1 serves as a running section counter stored in the drawing. Its value
                ' names the new group and is then increased: 4 gives a group named SN4_ followed
                ' by a yyMMddHHmmss timestamp and leaves USERi1 at 5.
                Dim GruppenNummer As Object = myDoc.GetVariable("USERi1")
                myDoc.SetVariable("USERi1", GruppenNummer + 1)
                AcGruppe = myDoc.Groups.Add("SN" & GruppenNummer & "_" & Format(Now, "yyMMddHHmmss").ToString)


            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
            ' The polyline joins AcGruppe before GetText runs, because BeschriftungEinfuegen
            ' appends the two marker blocks to the same group.
            oEnts(0) = oPlineObj
            AcGruppe.AppendItems(oEnts)
            AcGruppe.Update()

            GetText()

        End If


    End Sub
    ''' <summary>
    ''' Inserts the two end-marker blocks at PT and SP2, sets their first attribute to T1 and T2,
    ''' and adds both to AcGruppe. TH scales the blocks unless paper space overrides it.
    ''' </summary>
    Private Sub BeschriftungEinfuegen(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double)

        Dim sINameL As String = ""
        Dim sINameR As String = ""
        Dim BlkLine1 As GcadBlockReference = Nothing
        Dim BlkLine2 As GcadBlockReference = Nothing

        Dim ent1Att As Object
        Dim ent2Att As Object
        Dim oEnts(1) As GcadEntity
        Dim BKS_U As GcadLayer = Nothing
        Dim vHoehe As Double = TH
        Dim iUBound As Short
        iUBound = myDoc.Blocks.Count

        ' In paper space the raw Text3 value replaces TH, so the drawing-scale factor applied in
        ' GetText only matters in model space. A point is first replaced by the current culture's
        ' decimal separator so that CDbl accepts it.
        If myDoc.ActiveSpace = GcadVbaLib.GcActiveSpace.gcPaperSpace Then

            Dim DPoint As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Text3.Text = Replace(Text3.Text, ".", DPoint)

            vHoehe = CDbl(Text3.Text)
        End If


        ' Net effect: for SL True, SLDirections equals RadioButton_H_down.Checked; otherwise it
        ' equals RadioButton_V_links.Checked. The value is written to the shared field, which also
        ' steers Glassinsert.
        If SL = True Then
            If RadioButton_H_down.Checked = True And RadioButton_V_links.Checked = True Then SLDirections = True
            If RadioButton_H_down.Checked = True And RadioButton_V_links.Checked = False Then SLDirections = True
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = True Then SLDirections = False
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = False Then SLDirections = False
        Else
            If RadioButton_H_down.Checked = True And RadioButton_V_links.Checked = True Then SLDirections = True
            If RadioButton_H_down.Checked = True And RadioButton_V_links.Checked = False Then SLDirections = False
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = True Then SLDirections = True
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = False Then SLDirections = False
        End If

        Try

            ' SL True gives SB_L/SB_R when SLDirections is True and SB_L1/SB_R1 when it is False,
            ' for ind 0 or 1. A False vLnR swaps left and right.
            If SL = True Then

                If SLDirections = True Then
                    If ind = 0 Then
                        sINameL = "SB_L.dwg"
                        sINameR = "SB_R.dwg"
                    End If

                End If

                If SLDirections = False Then
                    If ind = 0 Then
                        sINameL = "SB_L1.dwg"
                        sINameR = "SB_R1.dwg"
                    End If

                End If
                If SLDirections = True Then
                    If ind = 1 Then
                        sINameL = "SB_L.dwg"
                        sINameR = "SB_R.dwg"
                    End If

                End If

                If SLDirections = False Then
                    If ind = 1 Then
                        sINameL = "SB_L1.dwg"
                        sINameR = "SB_R1.dwg"
                    End If

                End If

                If vLnR = False Then
                    Dim sName1 As String
                    Dim sName2 As String

                    sName1 = sINameL
                    sName2 = sINameR
                    sINameL = sName2
                    sINameR = sName1

                End If

            End If



            ' The unconditional SLDirections True test runs after the ind 1 test, so with True the
            ' names are always SB_O/SB_U. With False, ind 1 gives SB_O1/SB_U1 and ind 0 gives
            ' SB_O/SB_U; a False vOnU swaps the pair. Errors in this selection are swallowed,
            ' keeping the names set so far.
            If SL = False Then
                If SLDirections = True Then
                    If ind = 1 Then
                        sINameL = "SB_O1.dwg"
                        sINameR = "SB_U1.dwg"
                    End If

                End If

                If SLDirections = False Then
                    If ind = 1 Then
                        sINameL = "SB_O1.dwg"
                        sINameR = "SB_U1.dwg"
                    End If

                End If
                If SLDirections = True Then
                    sINameL = "SB_O.dwg"
                    sINameR = "SB_U.dwg"

                End If

                If SLDirections = False Then
                    If ind = 0 Then
                        sINameL = "SB_O.dwg"
                        sINameR = "SB_U.dwg"
                    End If
                End If

                If vOnU = False Then
                    Dim sName1 As String
                    Dim sName2 As String

                    sName1 = sINameL
                    sName2 = sINameR
                    sINameL = sName2
                    sINameR = sName1

                End If

            End If
        Catch ex1 As Exception
        End Try

        ' Model-space markers follow the UCS angle BKSWinkel, while paper-space ones are
        ' unrotated. vHoehe scales x and y, and z stays 1.
        If myDoc.ActiveSpace = GcadVbaLib.GcActiveSpace.gcModelSpace Then
            BlkLine1 = myDoc.ModelSpace.InsertBlock(PT, sINameL, vHoehe, vHoehe, 1, BKSWinkel)
            BlkLine2 = myDoc.ModelSpace.InsertBlock(SP2, sINameR, vHoehe, vHoehe, 1, BKSWinkel)
        Else
            BlkLine1 = myDoc.PaperSpace.InsertBlock(PT, sINameL, vHoehe, vHoehe, 1, 0)
            BlkLine2 = myDoc.PaperSpace.InsertBlock(SP2, sINameR, vHoehe, vHoehe, 1, 0)
        End If


        ' Layer VI_TEXT is created with colour 121 and linetype Continuous if it does not exist
        ' yet.
        Try
            BKS_U = myDoc.Layers.Item("VI_TEXT")
        Catch ex As Exception
            BKS_U = myDoc.Layers.Add("VI_TEXT")
            BKS_U.color = 121
            BKS_U.Linetype = "Continuous"
        End Try

        BlkLine1.Layer = "VI_TEXT"
        BlkLine2.Layer = "VI_TEXT"
        BlkLine1.Update()
        BlkLine2.Update()
        ' Each marker block is expected to carry at least one attribute, and the first one
        ' receives the label text.
        ent1Att = BlkLine1.GetAttributes
        ent2Att = BlkLine2.GetAttributes
        ent1Att(0).TextString = T1
        ent2Att(0).TextString = T2
        oEnts(0) = BlkLine1
        oEnts(1) = BlkLine2
        BlkLine1.Update()
        BlkLine2.Update()
        AcGruppe.AppendItems(oEnts)
    End Sub
    Private Sub Schnittbezeichnung(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double, ByVal Px() As Double)



    End Sub
    ''' <summary>
    ''' Works out the label height from the drawing scale and the chosen text pair, then hands both
    ''' to BeschriftungEinfuegen.
    ''' </summary>
    Private Sub GetText()

        Dim T1 As String = ""
        Dim T2 As String = ""

        Dim Mup As Double
        Dim TH As Double

        If myDoc.ActiveSpace = GcadVbaLib.GcActiveSpace.gcModelSpace Then
        End If

        ' Versions above 17.0 take the scale from the annotation scale: CANNOSCALEVALUE 0.02 gives
        ' Mup 50 and a default height of 350. Older versions use DIMSCALE directly.
        If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
            Mup = 1 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            Mup = 1 * myDoc.GetVariable("DIMSCALE")
        End If

        TH = 7.0 * Mup

        ' ind selects which pair of text boxes supplies the two labels; any other value leaves
        ' both labels empty.
        Select Case ind
            Case 0
                T1 = _Text1_0.Text
                T2 = _Text2_0.Text

            Case 1
                T1 = _Text1_1.Text
                T2 = _Text2_1.Text

        End Select


        ' A height typed into Text3 overrides the default factor 7. If it does not convert, Text3
        ' is reset to 7 and TH keeps 7 times Mup.
        If Text3.Text <> "" Then
            Try
                Dim TD As Double
                TD = CDbl(Text3.Text)
                TH = TD * Mup
            Catch ex As Exception
                Text3.Text = "7"
            End Try
        End If

        BeschriftungEinfuegen(T1, T2, TH)


    End Sub

    ''' <summary>
    ''' xUpdate stays True while UpdateText1 writes the four boxes, so any TextChanged raised by
    ''' those writes returns at once. UpdateText1 clears the flag at the end.
    ''' </summary>
    Private Sub _Text1_0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not xUpdate Then
            xUpdate = True
            UpdateText1(sender.text)
        End If
    End Sub
    ''' <summary>
    ''' Copies one text into both label boxes of both pairs, so both ends of the section carry the
    ''' same label.
    ''' </summary>
    Private Sub UpdateText1(ByVal Txt1 As String)
        _Text1_0.Text = Txt1
        _Text1_1.Text = Txt1
        _Text2_0.Text = Txt1
        _Text2_1.Text = Txt1
        xUpdate = False
    End Sub
    ''' <summary>
    ''' Uses the same guard as the first handler, but only the second label of each pair is
    ''' overwritten, so the two ends can then differ.
    ''' </summary>
    Private Sub _Text2_3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not xUpdate Then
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
