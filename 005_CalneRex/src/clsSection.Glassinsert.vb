' Places glass elements and draws section lines with their labels in the active ZWCAD drawing.
' Glassinsert reads a glass build-up string into the shared total gltotal and works out four glass
' points from PX, the alignment flags and the Pa5/Pa8 element values. It then hands one pair of
' those points to clsGlazing.GlasEinf. SchnittLinieZeichnen draws the section polyline, starts a
' new group in AcGruppe and then calls GetText, which picks the label texts and height and passes
' them to BeschriftungEinfuegen. BeschriftungEinfuegen inserts two label blocks into that same
' group. The text-box handlers share the xUpdate flag, so they can mirror label text between boxes
' without re-entering each other.
Imports System.Globalization

Partial Public Class clsSection
    Inherits UserControl
    '===dekl===

    Public WithEvents Text3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The _Text1_x and _Text2_x boxes hold the two label texts for ind 0 and ind 1. GetText reads
    ''' the pair that matches ind, and the TextChanged handlers at the end keep the boxes in step.
    ''' </summary>
    Public WithEvents _Text2_0 As System.Windows.Forms.TextBox
    Public WithEvents _Text1_0 As System.Windows.Forms.TextBox
    Public WithEvents _Text2_1 As System.Windows.Forms.TextBox
    Public WithEvents _Text1_1 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Builds two glass segments in UCS values. The LE–RE pair runs GSchlag along x, and the LP–RP
    ''' pair runs Gwid along y. Only one pair, chosen by SL, is passed to GlasEinf. The method also
    ''' sets gltotal and may rewrite the caller's PX and raise bwd.
    ''' </summary>
    Private Sub Glassinsert(ByVal Oglass() As String, ByVal PX() As Double, ByVal Ipblock() As Double)
        Dim d As Double
        Dim e As Double

        Dim Gheigh As String = Oglass(0)  'glasstärke, @35,30
        ' GSchlag is the x distance from GlasLE to GlasRE. Gwid is the y distance from GlasRP up
        ' to GlasLP.
        Dim GSchlag As Double = CDbl(Oglass(1)) 'Schlagen des Glases, @ 0.35m
        Dim Gwid As Double = CDbl(Oglass(2)) 'Breite glass,  @ 1.20, 0.90
        Dim Gkom As String

        ' An empty build-up falls back to "5;14;5;0;0", so Gkom is never empty below.
        If (Oglass(3) <> "") Then
            Gkom = Oglass(3)
        Else
            Gkom = "5;14;5;0;0"
        End If

        ' Column 10 of the first parameter row is an extra offset that moves the glass points. An
        ' empty entry leaves it at 0.
        Dim GBL As String = m_str_Parameters(0, 10)
        Dim sbGlasBreite As Double = 0
        If GBL <> "" Then
            sbGlasBreite = Convert.ToDouble(GBL)
        End If

        Dim GrundPL(1) As Double
        Dim GlasLE(2) As Double
        Dim GlasLP(2) As Double
        Dim GlasRE(2) As Double
        Dim GlasRP(2) As Double
        Dim EinfG As Object = Nothing
        Dim DI1 As String
        Dim DI2 As String
        Dim DI3 As String
        Dim DI4 As String
        Dim DI5 As String

        Dim DG1 As Double = 0
        Dim DG2 As Double = 0
        Dim DG3 As Double = 0
        Dim DG4 As Double = 0
        Dim DG5 As Double = 0
        If Not bksw And bwd = 1 Then
            Dim ptx(2) As Double
            ' PX is an array, so ByVal still shares it: writing PX(0) and PX(1) leaves the
            ' caller's point in UCS values, and bwd rises so that no later element turns it
            ' again. When bksw is True, or an element before turned it, PX is used as given.
            bwd = bwd + 1
            ' PX goes from World into UCS so that the offsets below run along UCS axes. The
            ' results are rounded to 4 places, as every point in this method is.
            ptx = myDoc.Utility.TranslateCoordinates(PX, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
            ptx(0) = Math.Round(ptx(0), 4)
            ptx(1) = Math.Round(ptx(1), 4)
            ptx(0) = Math.Round(ptx(0), 4)
            ptx(1) = Math.Round(ptx(1), 4)
            PX(0) = ptx(0)
            PX(1) = ptx(1)
        End If

        If Gkom = "" Then
            'das glas einfügen
        Else
            DI1 = ""
            ' Mid is 1-based while IndexOf is 0-based, so Mid(s, 1, IndexOf) gives the text before
            ' the first ";" and Mid(s, IndexOf + 2) gives the text after it. For "5;14;5;0;0",
            ' IndexOf is 1, so DI1 is "5" and DI2 is "14;5;0;0". Five fields are read this way,
            ' and a non-numeric field counts as 0.
            DI1 = Mid(Gkom, 1, Gkom.IndexOf(";"))
            If IsNumeric(DI1) Then DG1 = Convert.ToDouble(DI1)
            DI2 = Mid(Gkom, Gkom.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG2 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG3 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG4 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = DI2
            If IsNumeric(DI1) Then DG5 = Convert.ToDouble(DI1)
        End If

        ' For the default build-up this is 5+14+5+0+0 = 24. The value is kept in the shared field
        ' gltotal.
        gltotal = DG1 + DG2 + DG3 + DG4 + DG5

        d = 0

        ' With centre alignment, d is half the Pa5 value of the last element whose Pa8 is 20 or
        ' 30. Otherwise d stays 0, and only the non-bottom branch uses it.
        If CentreAlign Then
            For i = 0 To ObjectList.Count - 1 Step +1

                If Pa8(i) = 30 Or Pa8(i) = 20 Then
                    d = CDbl(Pa5(i))
                    d = d / 2
                End If
            Next
        End If
        DI3 = CStr(Pa4(0))
        DI4 = CStr(Pa5(0))
        Dim ds46 As Double = 0
        Dim ds47 As Double = 0
        If DI3 <> "" Then ds46 = Convert.ToDouble(DI3)
        If DI4 <> "" Then ds47 = Convert.ToDouble(DI4)

        ' GrundPL is the base point from bData entries 13 and 14. Ipblock(0) shifts its x, and
        ' that shift reaches GlasLE and GlasRE in both branches.
        GrundPL(0) = CDbl(bData(13)) + Ipblock(0)
        GrundPL(1) = CDbl(bData(14))
        GrundPL(0) = Math.Round(GrundPL(0), 4)
        GrundPL(1) = Math.Round(GrundPL(1), 4)
        e = 0
        ' e is the Pa5 value of the last element whose Pa8 is 10, or 0 if no element has that
        ' value.
        For i = 0 To ObjectList.Count - 1
            If Pa8(i) = 10 Then
                e = CDbl(Pa5(i))
            End If
        Next
        ' Bottom alignment offsets the y value of GlasLE from PX(1) by gltotal + e or by
        ' sbGlasBreite, depending on SL, SLDirections and sect. For example, with SL, SLDirections
        ' and sect all true, BlkIns 0, PX(1) = 100, gltotal = 24 and e = 10, GlasLE(1) = 100 - 34
        ' = 66.
        If BottomAlign Then
            GlasLE(0) = GrundPL(0)
            If SL Then
                If SLDirections Then
                    If sect Then
                        ' A BlkIns value outside 0 to 8 matches neither case here, so GlasLE(1)
                        ' keeps its initial 0.
                        If BlkIns = 1 Or BlkIns = 2 Or BlkIns = 3 Or BlkIns = 4 Or BlkIns = 0 Then
                            GlasLE(1) = PX(1) - (gltotal + e)
                        ElseIf BlkIns = 5 Or BlkIns = 6 Or BlkIns = 7 Or BlkIns = 8 Then
                            GlasLE(1) = PX(1) + (e + sbGlasBreite)
                        End If
                    Else
                        GlasLE(1) = PX(1) + sbGlasBreite
                    End If
                Else
                    If sect Then
                        GlasLE(1) = PX(1) + (gltotal + e)
                    Else
                        GlasLE(1) = PX(1) - sbGlasBreite
                    End If
                End If
            Else
                If SLDirections Then
                    If sect Then
                        GlasLE(1) = PX(1) - (gltotal + e)
                    Else
                        GlasLE(1) = PX(1) + sbGlasBreite
                    End If
                Else
                    If sect Then
                        GlasLE(1) = PX(1) + (gltotal + e)
                    Else
                        GlasLE(1) = PX(1) - sbGlasBreite
                    End If
                End If
            End If

            GlasLE(2) = 0
            GlasLE(0) = Math.Round(GlasLE(0), 4)
            GlasLE(1) = Math.Round(GlasLE(1), 4)
            GlasLE(2) = Math.Round(GlasLE(2), 4)

            ' GlasRE shares the y value of GlasLE and lies GSchlag further along x.
            GlasRE(0) = GlasLE(0) + GSchlag
            GlasRE(1) = GlasLE(1)
            GlasRE(2) = 0
            GlasRE(0) = Math.Round(GlasRE(0), 4)
            GlasRE(1) = Math.Round(GlasRE(1), 4)
            GlasRE(2) = Math.Round(GlasRE(2), 4)
            If SLDirections Then
                If sect Then
                    GlasLP(0) = PX(0) + sbGlasBreite + gltotal
                Else
                    GlasLP(0) = PX(0) + sbGlasBreite
                End If
            Else
                If sect Then
                    GlasLP(0) = PX(0) - (e + sbGlasBreite)
                Else
                    GlasLP(0) = PX(0) - (e + sbGlasBreite)
                End If
            End If
            ' In this branch Ipblock(1) raises both LP and RP. They share one x value and are Gwid
            ' apart in y.
            GlasLP(1) = GrundPL(1) + Gwid + Ipblock(1)
            GlasLP(2) = 0
            GlasLP(0) = Math.Round(GlasLP(0), 4)
            GlasLP(1) = Math.Round(GlasLP(1), 4)
            GlasLP(2) = Math.Round(GlasLP(2), 4)
            GlasRP(0) = GlasLP(0)
            GlasRP(1) = GrundPL(1) + Ipblock(1)
            GlasRP(2) = 0
            GlasRP(0) = Math.Round(GlasRP(0), 4)
            GlasRP(1) = Math.Round(GlasRP(1), 4)
            GlasRP(2) = Math.Round(GlasRP(2), 4)
        Else

            ' Without bottom alignment the offsets also include d, and Ipblock(1) is not added to
            ' LP or RP. For example, with SLDirections and sect true, PX(1) = 100, d = 20, e = 10
            ' and gltotal = 24, GlasLE(1) = 100 - 54 = 46.
            GlasLE(0) = GrundPL(0)
            If SLDirections Then
                If sect Then
                    GlasLE(1) = PX(1) - (d + e + gltotal)
                Else
                    GlasLE(1) = PX(1) - (d + e) + sbGlasBreite
                End If
            Else
                If sect Then
                    GlasLE(1) = PX(1) + (d + e + gltotal)
                Else
                    GlasLE(1) = PX(1) + (d + e - sbGlasBreite)
                End If
            End If
            GlasLE(2) = 0
            GlasLE(0) = Math.Round(GlasLE(0), 4)
            GlasLE(1) = Math.Round(GlasLE(1), 4)
            GlasLE(2) = Math.Round(GlasLE(2), 4)

            GlasRE(0) = GlasLE(0) + GSchlag
            GlasRE(1) = GlasLE(1)
            GlasRE(2) = 0
            GlasRE(0) = Math.Round(GlasRE(0), 4)
            GlasRE(1) = Math.Round(GlasRE(1), 4)
            GlasRE(2) = Math.Round(GlasRE(2), 4)
            If SLDirections Then
                GlasLP(0) = PX(0) - (d - sbGlasBreite)
            Else
                GlasLP(0) = PX(0) + d - sbGlasBreite
            End If

            GlasLP(1) = GrundPL(1) + Gwid
            GlasLP(2) = 0
            GlasLP(0) = Math.Round(GlasLP(0), 4)
            GlasLP(1) = Math.Round(GlasLP(1), 4)
            GlasLP(2) = Math.Round(GlasLP(2), 4)

            GlasRP(0) = GlasLP(0)
            GlasRP(1) = GrundPL(1)
            GlasRP(2) = 0
            GlasRP(0) = Math.Round(GlasRP(0), 4)
            GlasRP(1) = Math.Round(GlasRP(1), 4)
            GlasRP(2) = Math.Round(GlasRP(2), 4)
        End If

        Dim EGW As New clsGlazing
        ' The points are worked out in UCS, so they are turned back to World before GlasEinf. When
        ' bksw is True they are passed on unchanged.
        If Not bksw Then
            GlasLE = myDoc.Utility.TranslateCoordinates(GlasLE, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
            GlasLP = myDoc.Utility.TranslateCoordinates(GlasLP, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
            GlasRE = myDoc.Utility.TranslateCoordinates(GlasRE, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
            GlasRP = myDoc.Utility.TranslateCoordinates(GlasRP, ZWCAD.ZcCoordinateSystem.zcUCS, ZWCAD.ZcCoordinateSystem.zcWorld, 0)
        End If
        ' SL picks the LE/LP pair and otherwise the RE/RP pair. SLDirections sets which point of
        ' the pair goes first.
        If SL Then
            If SLDirections Then
                EinfG = EGW.GlasEinf(GlasLE, GlasLP, Gkom, 0, 0)
            Else
                EinfG = EGW.GlasEinf(GlasLP, GlasLE, Gkom, 0, 0)
            End If
        Else
            If SLDirections Then
                EinfG = EGW.GlasEinf(GlasRE, GlasRP, Gkom, 0, 0)
            Else
                EinfG = EGW.GlasEinf(GlasRP, GlasRE, Gkom, 0, 0)
            End If
        End If
        EGW = Nothing
    End Sub

    ''' <summary>
    ''' Parses the build-up string exactly as Glassinsert does, and sets only the shared gltotal. PX
    ''' and the point arrays are not used.
    ''' </summary>
    Private Sub Glassinsert2(ByVal Oglass() As String, ByVal PX() As Double)
        Dim Gwid As Double
        Dim Gheigh As String = Oglass(0)  'glasstärke, @35,30
        Dim GSchlag As Double = CDbl(Oglass(1)) 'Schlagen des Glases, @ 0.35m
        Gwid = CDbl(Oglass(2)) 'Breite glass,  @ 1.20, 0.90
        Dim Gkom As String
        If Oglass(3) <> "" Then
            Gkom = Oglass(3)
        Else
            Gkom = "5;14;5;0;0"
        End If
        Dim GlasPX(1) As Double

        Dim GlasLE(2) As Double
        Dim GlasLP(2) As Double
        Dim GlasRE(2) As Double
        Dim GlasRP(2) As Double

        Dim DI1 As String
        Dim DI2 As String
        Dim DI3 As String
        Dim DI4 As String
        Dim DI5 As String

        Dim DG1 As Double = 0
        Dim DG2 As Double = 0
        Dim DG3 As Double = 0
        Dim DG4 As Double = 0
        Dim DG5 As Double = 0


        If Gkom = "" Then
            'das glas einfügen
        Else
            DI1 = ""
            DI1 = Mid(Gkom, 1, Gkom.IndexOf(";"))
            If IsNumeric(DI1) Then DG1 = Convert.ToDouble(DI1)
            DI2 = Mid(Gkom, Gkom.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG2 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG3 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = Mid(DI2, 1, DI2.IndexOf(";"))
            If IsNumeric(DI1) Then DG4 = Convert.ToDouble(DI1)
            DI2 = Mid(DI2, DI2.IndexOf(";") + 2)
            DI1 = DI2
            If IsNumeric(DI1) Then DG5 = Convert.ToDouble(DI1)
        End If

        gltotal = DG1 + DG2 + DG3 + DG4 + DG5

    End Sub

    ''' <summary>
    ''' Runs only when CheckBox1_Y_N is ticked. Pltlist is passed straight to AddPolyline in
    ''' whichever space is active.
    ''' </summary>
    Private Sub SchnittLinieZeichnen(ByVal Pltlist() As Double)
        '=========dekl=======
        Dim PLine3 As ZWCAD.ZcadPolyline = Nothing
        Dim Pntt As String
        Dim Points(0) As ZWCAD.ZcadEntity
        '===temp==
        Dim tLayer As ZWCAD.ZcadLayer = Nothing
        Dim hgc As Short
        '=====End dekl======

        If CheckBox1_Y_N.Checked Then
            Pntt = "Punkt"

            hgc = CShort(Pltlist.Length - 1)

            Err.Clear()
            If myDoc.ActiveSpace = ZWCAD.ZcActiveSpace.zcModelSpace Then
                PLine3 = myDoc.ModelSpace.AddPolyline(Pltlist)
            Else
                PLine3 = myDoc.PaperSpace.AddPolyline(Pltlist)
            End If

            ' A failed lookup of VI_CENT creates the layer with colour 133 and linetype CENTER2.
            ' The new line is then placed on that layer.
            Try
                tLayer = myDoc.Layers.Item("VI_CENT")
            Catch ex As Exception
                Try
                    tLayer = myDoc.Layers.Add("VI_CENT")
                    tLayer.color = 133
                    tLayer.Linetype = "CENTER2"
                Catch ex1 As Exception
                    MsgBox(Err.Description, MsgBoxStyle.SystemModal)
                End Try
            End Try
            PLine3.Layer = "VI_CENT"
            '===Gruppe Festlegen===
            'Bezeichnung als Gruppe festlegen
            Try
                ' The drawing variable USERi1 counts section groups, and each call raises it by 1.
                ' The group name is "SN", the old counter, "_" and a 12-digit stamp from the
                ' current time, so repeated sections get distinct names.
                Dim tv As Object = myDoc.GetVariable("USERi1")
                myDoc.SetVariable("USERi1", tv + 1)
                AcGruppe = myDoc.Groups.Add("SN" & tv & "_" & Format(Now, "yyMMddHHmmss").ToString)
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            End Try
            ' The polyline goes into the group before GetText runs. BeschriftungEinfuegen appends
            ' its label blocks to this same AcGruppe, so the group must already exist.
            Points(0) = CType(PLine3, ZWCAD.ZcadEntity)
            AcGruppe.AppendItems(Points)
            AcGruppe.Update()

            GetText()

        End If
    End Sub

    ''' <summary>
    ''' Inserts the two label blocks at PT and SP2, writes T1 and T2 into their first attributes and
    ''' adds both to AcGruppe. It also sets the shared SLDirections that later Glassinsert calls
    ''' read.
    ''' </summary>
    Private Sub BeschriftungEinfuegen(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double)
        '=========dekl=======
        Dim Anz As Short 'Anzahl Blöcke
        Dim BR1 As Object
        Dim BR2 As Object
        Dim BR3 As ZWCAD.ZcadBlockReference = Nothing
        Dim BR4 As ZWCAD.ZcadBlockReference = Nothing
        Dim BlkRef As String = ""
        Dim BlkRef1 As String = ""
        Dim TXTHL As Double
        Dim NewBlock(1) As ZWCAD.ZcadEntity
        '===temp==
        Dim tLayer As ZWCAD.ZcadLayer = Nothing
        '=====End dekl======

        TXTHL = TH
        Anz = myDoc.Blocks.Count

        ' In paper space, a non-empty Text3 replaces the height with its own value, with no
        ' DIMSCALE factor applied. The "." in Text3 is rewritten to the culture's decimal
        ' separator in place first.
        If myDoc.ActiveSpace = ZWCAD.ZcActiveSpace.zcPaperSpace Then
            Dim Decs As String
            Decs = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            Text3.Text = Replace(Text3.Text, ".", Decs, 1, -1, CompareMethod.Binary)

            If Text3.Text <> "" Then TXTHL = CDbl(Text3.Text)
        End If
        ' Across the four cases, SLDirections ends up equal to RadioButton_H_down.Checked when SL
        ' is set, and equal to RadioButton_V_links.Checked otherwise.
        If SL Then
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked Then
                SLDirections = True
            End If
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked = False Then
                SLDirections = True
            End If
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked Then
                SLDirections = False
            End If
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = False Then
                SLDirections = False
            End If
        Else
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked Then
                SLDirections = True
            End If
            If RadioButton_H_down.Checked And RadioButton_V_links.Checked = False Then
                SLDirections = False
            End If
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked Then
                SLDirections = True
            End If
            If RadioButton_H_down.Checked = False And RadioButton_V_links.Checked = False Then
                SLDirections = False
            End If
        End If
        ' With SL, SLDirections chooses SB_L/SB_R or SB_L1/SB_R1. Without SL, ind alone chooses
        ' SB_O/SB_U or the "1" variants. Any ind other than 0 or 1 leaves both names empty. A
        ' False vLnR or vOnU swaps which block goes to PT and which to SP2.
        Try
            If SL Then
                If SLDirections Then
                    If ind = 0 Then
                        BlkRef = "SB_L.dwg"
                        BlkRef1 = "SB_R.dwg"
                    End If
                End If
                If SLDirections = False Then
                    If ind = 0 Then
                        BlkRef = "SB_L1.dwg"
                        BlkRef1 = "SB_R1.dwg"
                    End If
                End If
                If SLDirections Then
                    If ind = 1 Then
                        BlkRef = "SB_L.dwg"
                        BlkRef1 = "SB_R.dwg"
                    End If
                End If
                If SLDirections = False Then
                    If ind = 1 Then
                        BlkRef = "SB_L1.dwg"
                        BlkRef1 = "SB_R1.dwg"
                    End If
                End If
                If vLnR = False Then
                    Dim TemL As String = BlkRef
                    Dim TemL1 As String = BlkRef1
                    BlkRef = TemL1
                    BlkRef1 = TemL
                End If
            End If
            If SL = False Then
                If SLDirections Then
                    If ind = 1 Then
                        BlkRef = "SB_O1.dwg"
                        BlkRef1 = "SB_U1.dwg"
                    End If
                End If
                If SLDirections = False Then
                    If ind = 1 Then
                        BlkRef = "SB_O1.dwg"
                        BlkRef1 = "SB_U1.dwg"
                    End If
                End If
                If SLDirections Then
                    If ind = 0 Then
                        BlkRef = "SB_O.dwg"
                        BlkRef1 = "SB_U.dwg"
                    End If
                End If
                If SLDirections = False Then
                    If ind = 0 Then
                        BlkRef = "SB_O.dwg"
                        BlkRef1 = "SB_U.dwg"
                    End If
                End If
                If vOnU = False Then
                    Dim TemL As String = BlkRef
                    Dim TemL1 As String = BlkRef1
                    BlkRef = TemL1
                    BlkRef1 = TemL
                End If
            End If
        Catch ex As Exception
        End Try

        ' TXTHL scales both x and y, and z stays 1. Model space rotates the blocks by BKSWinkel,
        ' while paper space inserts them unrotated.
        If myDoc.ActiveSpace = ZWCAD.ZcActiveSpace.zcModelSpace Then 'In model Space einfügen
            BR3 = myDoc.ModelSpace.InsertBlock(PT, BlkRef, TXTHL, TXTHL, 1, BKSWinkel)
            BR4 = myDoc.ModelSpace.InsertBlock(SP2, BlkRef1, TXTHL, TXTHL, 1, BKSWinkel)
        Else
            BR3 = myDoc.PaperSpace.InsertBlock(PT, BlkRef, TXTHL, TXTHL, 1, 0)
            BR4 = myDoc.PaperSpace.InsertBlock(SP2, BlkRef1, TXTHL, TXTHL, 1, 0)
        End If
        ' A failed lookup of VI_TEXT creates the layer with colour 121 and a continuous linetype.
        Try
            tLayer = myDoc.Layers.Item("VI_TEXT")
        Catch ex As Exception
            tLayer = myDoc.Layers.Add("VI_TEXT")
            tLayer.color = 121
            tLayer.Linetype = "Continuous"
        End Try
        BR3.Layer = "VI_TEXT"
        BR4.Layer = "VI_TEXT"

        BR3.Update()
        BR4.Update()
        ' Only the first attribute of each block is written, and the blocks are updated again so
        ' the new text shows.
        BR1 = BR3.GetAttributes
        BR2 = BR4.GetAttributes
        BR1(0).TextString = T1
        BR2(0).TextString = T2
        NewBlock(0) = CType(BR3, ZWCAD.ZcadEntity)
        NewBlock(1) = CType(BR4, ZWCAD.ZcadEntity)
        BR3.Update()
        BR4.Update()


        AcGruppe.AppendItems(NewBlock)


    End Sub

    Private Sub Schnittbezeichnung(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double, ByVal Px() As Double)

    End Sub

    ''' <summary>
    ''' Works out the label height and chooses the text pair by ind before handing both to
    ''' BeschriftungEinfuegen.
    ''' </summary>
    Private Sub GetText()
        Dim THoehe As Double
        Dim Faktor As Double
        Dim Tx1 As String = ""
        Dim Tx2 As String = ""
        Dim Eingabe As Double

        ' The height is 7 drawing units times DIMSCALE. For example, with DIMSCALE 50 the default
        ' is 350, and a Text3 value of "2.5" gives 125.
        Faktor = CDbl(1.0 * myDoc.GetVariable("DIMSCALE"))
        THoehe = 7 * Faktor
        Select Case ind
            Case 0
                Tx1 = _Text1_0.Text
                Tx2 = _Text2_0.Text
            Case 1
                Tx1 = _Text1_1.Text
                Tx2 = _Text2_1.Text
        End Select
        ' If Text3 cannot be read as a number, it is reset to "7" and the default height is kept.
        If Text3.Text <> "" Then
            Try
                Eingabe = Convert.ToDouble(Text3.Text.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                THoehe = Eingabe * Faktor
            Catch ex As Exception
                Text3.Text = "7"
            End Try
        End If
        BeschriftungEinfuegen(Tx1, Tx2, THoehe)
    End Sub

    ''' <summary>
    ''' Both Text1 boxes share this handler. xUpdate is raised first, so the TextChanged events
    ''' fired by UpdateText1's own assignments return at once instead of recursing.
    ''' </summary>
    Private Sub _Text1_0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text1_0.TextChanged, _Text1_1.TextChanged
        If Not xUpdate Then
            xUpdate = True
            UpdateText1(CStr(sender.text))
        End If
    End Sub

    ''' <summary>
    ''' Text typed into a Text1 box is copied into all four boxes, which overwrites the Text2 pair
    ''' too. xUpdate is cleared only after every box is set.
    ''' </summary>
    Private Sub UpdateText1(ByVal Txt1 As String)
        _Text1_0.Text = Txt1
        _Text1_1.Text = Txt1
        _Text2_0.Text = Txt1
        _Text2_1.Text = Txt1
        xUpdate = False
    End Sub

    ''' <summary>
    ''' Both Text2 boxes share this handler, with the same xUpdate guard as the Text1 handler.
    ''' </summary>
    Private Sub _Text2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text2_0.TextChanged, _Text2_1.TextChanged
        If Not xUpdate Then
            xUpdate = True
            UpdateText2(CStr(sender.text))
        End If
    End Sub

    ''' <summary>
    ''' Copies into the Text2 pair only, so the Text1 boxes keep their text.
    ''' </summary>
    Private Sub UpdateText2(ByVal Txt1 As String)
        _Text2_0.Text = Txt1
        _Text2_1.Text = Txt1
        xUpdate = False
    End Sub
End Class
