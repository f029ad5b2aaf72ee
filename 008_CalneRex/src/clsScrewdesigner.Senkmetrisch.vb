' Builds one CAD block definition that draws a countersunk metric screw seated in a tapped hole,
' then places it in model space. Senkmetrisch first fills an Scdef record from the form's text
' fields and the Matrix row, and picks a mode from the nut fields. It then lays out construction
' points with PolarPoint along angle W from Pt1. It adds each outline line and mirrors it about
' the axis Pt1–Pt2 to get the second half, and colours the lines by Verd, the sign of Ueberstand
' and the mode. Finally it inserts the head drawings chosen by the DIN text, assigns attributes,
' and inserts the finished block at Pt1.
Option Explicit On

Imports GcadVbaLib.Gcad
Imports GcadVbaLib.GcadConst
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports DORNERIO.CLIMATE32
Imports System.Threading

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl
#Region "Senkmetrisch TapanbohrungInsert"

    ''' <summary>
    ''' Matrix is read by index throughout: 2, 3, 14, 19, 11 and 20 feed the attributes, and 4, 6,
    ''' 13, 14, 17 and 18 feed the geometry. Pt1 must expose three coordinates, and W is an angle in
    ''' radians. No value is assigned to the function result. The inserted reference ends up in
    ''' SchraubeBlock.
    ''' </summary>
    Public Function Senkmetrisch(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, _
    ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object) As Object
        Dim LWandschraubeK1 As GcadVbaLib.GcadLine, LWandschraubeK2 As Object, LWandschraubeK2l As GcadVbaLib.GcadLine, Copy_LWandschraubeK2l As Object
        Dim LI As GcadVbaLib.GcadLine, LIh As GcadVbaLib.GcadLine, KopierIh As Object, X As Object
        Dim i As Short, Multbohr As Object = Nothing, koerper As GcadVbaLib.GcadBlockReference, LBKm11 As GcadVbaLib.GcadLine
        Dim LBKm1 As GcadVbaLib.GcadLine, LpKernschraubeK1 As GcadVbaLib.GcadLine, LpKernschraubeK2 As Object
        Dim LbIp As GcadVbaLib.GcadLine, LbNIp As Object
        Dim LIKp As GcadVbaLib.GcadLine, Copy_LIKp As Object, LbIKp As GcadVbaLib.GcadLine, Copy_LbIKp As Object, Laya As GcadVbaLib.GcadLayer
        Dim LB As GcadVbaLib.GcadLine, LBK As GcadVbaLib.GcadLine
        Dim Layhi As GcadVbaLib.GcadLayer, laylL As Object
        Dim Layc As GcadVbaLib.GcadLayer, Layme As GcadVbaLib.GcadLayer
        Dim pb As Object, pDK As Object, pgIK As Object, pgK As Object, pgIp As Object
        Dim pg As Object, pIK As Object, pbIp As Object, pbIK As Object, pbK As Object, pbIKp As Object
        Dim pgKl As Object, pgIKp As Object, pIKp As Object
        Dim Werte(2) As Double, pDKp As Object, pgK2 As Object, pKl As Object, Einheiten(6) As Double
        Dim pmf As GcadVbaLib.GcadLine, STsource2 As String
        pgKl = Nothing
        pKl = Nothing
        pbK = Nothing
        pb = Nothing
        LI = Nothing

        Dim Tap As GcadVbaLib.GcadBlock
        Dim defs As Scdef
        defs = New Scdef
        Tap = Nothing
        Dim Sname As String
        Dim iK As Short = 0

        ' Any run-time error, including a failed conversion or CAD call further down, jumps to
        ' Fehler. It is reported there, and the rest of the drawing is skipped.
        On Error GoTo Fehler
        ' The five layers are fetched once and reused. Laya, Layhi and Layme carry most lines.
        ' laylL is used only for the final line along the axis.
        Laya = Layer("S", "E", 0)
        Layhi = Layer("S", "HI", 0)
        Layc = Layer("S", "C", 0)
        Layme = Layer("S", "HA", 0)
        laylL = Layer("S", "Ce", 0)
        ' iK is the mode: 0 by default, 5 when Text_M_1 contains "utmutter", 6 when Text_M_2 does.
        ' The second test runs last, so 6 wins if both fields match. The point offsets and which
        ' lines are drawn both depend on it.
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then iK = 5
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then iK = 6

        Dim Temp As Object = Tab_SC.Text
        defs.sTab = CStr(Temp)

        ' Kopf is cut down to the text from "DIN" onward, so "Senkschraube DIN 7991" becomes "DIN
        ' 7991". The head-block Select Case further down matches on that result. If "DIN" is
        ' absent, InStr returns 0 and Mid raises an error, which goes to the handler.
        Dim Kopf As String = Text_Kopf.Text
        defs.sTxt = Kopf
        defs.sTxt = Kopf
        Dim Start As Short = InStr(1, Kopf, "DIN")
        Kopf = Mid(Kopf, Start)
        defs.sDIN = Kopf
        ' When Matrix(19) is "St", the material becomes "Stahl" plus Matrix(11) if that is
        ' non-empty, for example "Stahl 8.8". Any other Matrix(19) value is taken as is.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Not Matrix(11).ToString = "" Then
                    defs.sMat = "Stahl " & Matrix(11)
                Else
                    defs.sMat = "Stahl"
                End If
            Else
                defs.sMat = "Stahl"
            End If
        Else
            defs.sMat = CStr(Matrix(19))
        End If
        defs.sBN = Matrix(2)
        defs.sD = Matrix(3)
        defs.sL = CDbl(Matrix(14))
        defs.sOberf = Matrix(20)
        ' The block name joins the head text, Matrix(3), Matrix(14), material and surface. It adds
        ' the whole seconds from Timer and Nummer, so repeated calls with equal data still get
        ' different names.
        Sname = "SC_SC_" & Kopf & "_" & Matrix(3) & "_" & _
           Matrix(14) & "_" & defs.sMat & "_" & defs.sOberf & "_" & Fix(Timer) & "_" & Nummer
        defs.sName = Sname
        defs.sü = Ueberstand
        Einheiten(3) = Convert.ToDouble(D3.Text)
        Einheiten(4) = Convert.ToDouble(D4.Text)
        Einheiten(5) = Convert.ToDouble(D5.Text)
        Einheiten(6) = Convert.ToDouble(D6.Text)
        ' Two exclusive geometry paths follow. This one runs when Matrix(6) is a positive number.
        ' The one after handles "0" or empty. With AndAlso, an empty string never reaches the
        ' numeric comparison.
        If Matrix(6).ToString <> "" AndAlso Matrix(6) > 0 Then
            If Matrix(6).ToString <> "" Then

                ' Points along the axis from Pt1: pbK at distance Matrix(18), pbIK at Matrix(14),
                ' and pbIp a further Matrix(6) past pbK. Example with Pt1 = (0,0,0), W = 0,
                ' Matrix(18) = 5, Matrix(14) = 20 and Matrix(6) = 4: this gives (5,0,0), (20,0,0)
                ' and (9,0,0).
                pbK = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
                pbIK = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
                pIK = Pt2
                pbIp = AcDoc.Utility.PolarPoint(pbK, W, Matrix(6))
                ' Adding π/2 to W offsets sideways by half of Matrix(4) or half of Matrix(13).
                ' With Matrix(4) = 8 and the numbers above, pgK is (5,4,0). The mirror step later
                ' supplies the matching points on the other side of the axis.
                pgK = AcDoc.Utility.PolarPoint(pbK, W + Math.PI / 2, Matrix(4) / 2)
                pgIp = AcDoc.Utility.PolarPoint(pbIp, W + Math.PI / 2, Matrix(4) / 2)
                pgIK = AcDoc.Utility.PolarPoint(pIK, W + Math.PI / 2, Matrix(4) / 2)
                pKl = AcDoc.Utility.PolarPoint(pgIK, W, (Einheiten(3) + Einheiten(4) + Einheiten(5) + Einheiten(6)))

                pg = AcDoc.Utility.PolarPoint(pbIK, W + Math.PI / 2, Matrix(4) / 2)
                pIKp = AcDoc.Utility.PolarPoint(pbK, W + Math.PI / 2, Matrix(13) / 2)
                pbIKp = AcDoc.Utility.PolarPoint(pbIp, W + Math.PI / 2, Matrix(13) / 2)
                ' pDK moves back from pbIKp along W by half the difference of Matrix(13) and
                ' Matrix(4). pDKp applies the same step in the opposite direction from X.
                pDK = AcDoc.Utility.PolarPoint(pbIKp, W, (Matrix(13) - Matrix(4)) / 2)
                pgIKp = AcDoc.Utility.PolarPoint(pIK, W + Math.PI / 2, Matrix(13) / 2)
                ' Mode 6 leaves Einheiten(6) out of pgKl's distance, so that line stops shorter
                ' than in modes 0 and 5.
                Select Case iK
                    Case 0, 5
                        pgKl = AcDoc.Utility.PolarPoint(pgIKp, W, (Einheiten(3)) + Einheiten(4) + Einheiten(5) + Einheiten(6))
                    Case 6
                        pgKl = AcDoc.Utility.PolarPoint(pgIKp, W, (Einheiten(3)) + Einheiten(4) + Einheiten(5))
                End Select

                X = AcDoc.Utility.PolarPoint(pbIK, W + Math.PI / 2, Matrix(13) / 2)
                pDKp = AcDoc.Utility.PolarPoint(X, W + Math.PI, (Matrix(13) - Matrix(4)) / 2)
                ' Werte holds Pt1 as a Double array. It is used both as the block's base point and
                ' as the later insertion point, so geometry drawn in absolute coordinates lands
                ' back at Pt1.
                For i = 0 To 2
                    Werte(i) = Pt1(i)
                Next i

                ' pb is Matrix(18) + 3 back from pbK, which puts it 3 units behind Pt1 on the
                ' axis. It is the start of the final axis line.
                pb = AcDoc.Utility.PolarPoint(pbK, W + Math.PI, Matrix(18) + 3)
                ' For a negative Ueberstand the outer points are pulled onto pDKp and pg. The
                ' lines built on them then end at the hole edge, and pgIKp–pgKl collapses to a
                ' single point.
                If Ueberstand < 0 Then
                    pgIKp = pDKp
                    pgKl = pDKp
                    pKl = pg
                    pgIK = pg
                End If
                ' Every following AddLine goes into this new block definition. Each line is
                ' mirrored about Pt1–Pt2, so the outline is drawn once per side.
                Tap = AcDoc.Blocks.Add(Werte, Sname)

                LBK = AcDoc.Blocks.Item(Tap.Name).AddLine(pbIK, pg)
                LBKm1 = LBK.Mirror(Pt1, Pt2)
                LB = AcDoc.Blocks.Item(Tap.Name).AddLine(pg, pDKp)
                LBKm11 = LB.Mirror(Pt1, Pt2)
                ' The line from pgKl to pDKp is drawn only in mode 0. Modes 5 and 6 leave it out,
                ' and the same guard protects the layer assignments that use LI and Multbohr.
                If iK < 1 Then
                    LI = AcDoc.Blocks.Item(Tap.Name).AddLine(pgKl, pDKp)
                    Multbohr = LI.Mirror(Pt1, Pt2)
                End If
                ' These outline lines go on Layhi only when Ueberstand is negative and Verd is
                ' set. In every other combination they go on Laya.
                If Ueberstand < 0 Then
                    If Verd = True Then
                        LBK.Layer = Layhi.Name
                        LBKm1.Layer = Layhi.Name
                        LB.Layer = Layhi.Name
                        LBKm11.Layer = Layhi.Name
                        If iK < 1 Then
                            LI.Layer = Layhi.Name
                            Multbohr.Layer = Layhi.Name
                        End If
                    Else
                        LBK.Layer = Laya.Name
                        LBKm1.Layer = Laya.Name
                        LB.Layer = Laya.Name
                        LBKm11.Layer = Laya.Name
                        If iK < 1 Then
                            LI.Layer = Laya.Name
                            Multbohr.Layer = Laya.Name
                        End If
                    End If
                Else
                    LBK.Layer = Laya.Name
                    LBKm1.Layer = Laya.Name
                    LB.Layer = Laya.Name
                    LBKm11.Layer = Laya.Name
                    If iK < 1 Then
                        LI.Layer = Laya.Name
                        Multbohr.Layer = Laya.Name
                    End If
                End If
                ' The Layme lines are skipped only when Verd is set and Ueberstand is negative.
                ' The two branches draw identical geometry.
                If Verd = False Then
                    LWandschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pKl, pg)
                    LWandschraubeK2 = LWandschraubeK1.Mirror(Pt1, Pt2)
                    LWandschraubeK2l = AcDoc.Blocks.Item(Tap.Name).AddLine(pDKp, (AcDoc.Utility.PolarPoint(pDKp, W - Math.PI / 2, Matrix(13) / 2)))
                    Copy_LWandschraubeK2l = LWandschraubeK2l.Mirror(Pt1, Pt2)
                    LWandschraubeK1.Layer = Layme.Name
                    LWandschraubeK2.Layer = Layme.Name
                    LWandschraubeK2l.Layer = Layme.Name
                    Copy_LWandschraubeK2l.Layer = Layme.Name
                Else
                    If Ueberstand >= 0 Then
                        LWandschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pKl, pg)
                        LWandschraubeK2 = LWandschraubeK1.Mirror(Pt1, Pt2)
                        LWandschraubeK2l = AcDoc.Blocks.Item(Tap.Name).AddLine(pDKp, (AcDoc.Utility.PolarPoint(pDKp, W - Math.PI / 2, Matrix(13) / 2)))
                        Copy_LWandschraubeK2l = LWandschraubeK2l.Mirror(Pt1, Pt2)
                        LWandschraubeK1.Layer = Layme.Name
                        LWandschraubeK2.Layer = Layme.Name
                        LWandschraubeK2l.Layer = Layme.Name
                        Copy_LWandschraubeK2l.Layer = Layme.Name
                    End If
                End If
                ' Draws from pgIKp to pgKl on Layhi in every case. When Ueberstand is negative
                ' both points equal pDKp, so the line has zero length.
                LpKernschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pgIKp, pgKl)
                LpKernschraubeK2 = LpKernschraubeK1.Mirror(Pt1, Pt2)
                LpKernschraubeK1.Layer = Layhi.Name
                LpKernschraubeK2.Layer = Layhi.Name
                LIh = AcDoc.Blocks.Item(Tap.Name).AddLine(pIKp, pgIKp)
                KopierIh = LIh.Mirror(Pt1, Pt2)
                If Verd = True Then
                    LIh.Layer = Layhi.Name
                    KopierIh.Layer = Layhi.Name
                Else
                    LIh.Layer = Laya.Name
                    KopierIh.Layer = Laya.Name
                End If
                ' The extra pgIp/pbIp contour lines are drawn only when Verd is not set.
                If Verd = False Then
                    LIKp = AcDoc.Blocks.Item(Tap.Name).AddLine(pgIp, pgIK)
                    Copy_LIKp = LIKp.Mirror(Pt1, Pt2)
                    LbIKp = AcDoc.Blocks.Item(Tap.Name).AddLine(pgIp, pDK)
                    Copy_LbIKp = LbIKp.Mirror(Pt1, Pt2)
                    LbIp = AcDoc.Blocks.Item(Tap.Name).AddLine(pbIp, pbIKp)
                    LbNIp = LbIp.Mirror(Pt1, Pt2)
                    LIKp.Layer = Layme.Name
                    Copy_LIKp.Layer = Layme.Name
                    LbIKp.Layer = Layme.Name
                    Copy_LbIKp.Layer = Layme.Name
                    LbIp.Layer = Layme.Name
                    LbNIp.Layer = Layme.Name
                End If
            End If
        End If
        ' Second path, for Matrix(6) "0" or empty. A negative Matrix(6) fits neither path, so Tap
        ' stays Nothing, and the first use of Tap.Name below raises an error that goes to the
        ' handler.
        Dim testl As Object = Matrix(6)
        If testl = "0" OrElse testl = "" Then
            pbK = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
            pbIK = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
            pIK = Pt2
            pgK = AcDoc.Utility.PolarPoint(pbK, W + Math.PI / 2, Matrix(4) / 2)
            pgIK = AcDoc.Utility.PolarPoint(pIK, W + Math.PI / 2, Matrix(4) / 2)
            Select Case iK
                Case 0, 5
                    pKl = AcDoc.Utility.PolarPoint(pgIK, W, (Einheiten(3)) + Einheiten(4) + Einheiten(5) + Einheiten(6))
                Case 6
                    pKl = AcDoc.Utility.PolarPoint(pgIK, W, (Einheiten(3)) + Einheiten(4) + Einheiten(5))
            End Select
            pg = AcDoc.Utility.PolarPoint(pbIK, W + Math.PI / 2, Matrix(4) / 2)
            pIKp = AcDoc.Utility.PolarPoint(pbK, W + Math.PI / 2, Matrix(13) / 2)
            ' pgK2 sits on the Matrix(13)/2 offset line at pIKp, moved along W by half of
            ' Matrix(13) minus 0.476 times Matrix(17).
            pgK2 = AcDoc.Utility.PolarPoint(pIKp, W, (Matrix(13) - 0.476 * Matrix(17)) / 2)
            pgIKp = AcDoc.Utility.PolarPoint(pIK, W + Math.PI / 2, Matrix(13) / 2)
            ' On this path pgKl equals pgIKp in every mode. Unless Ueberstand changes it below,
            ' the pgIKp–pgKl line therefore has zero length.
            Select Case iK
                Case 0, 5
                    pgKl = pgIKp
                Case 6
                    pgKl = pgIKp
            End Select

            X = AcDoc.Utility.PolarPoint(pbIK, W + Math.PI / 2, Matrix(13) / 2)
            pDKp = AcDoc.Utility.PolarPoint(X, W + Math.PI, (Matrix(13) - Matrix(4)) / 2)
            For i = 0 To 2
                Werte(i) = Pt1(i)
            Next i
            pb = AcDoc.Utility.PolarPoint(pbK, W + Math.PI, Matrix(18) + 3)
            If Ueberstand < 0 Then
                pgIKp = pDKp
                pgKl = pDKp
                pKl = pg
                pgIK = pg
            End If
            Tap = AcDoc.Blocks.Add(Werte, Sname)
            LBK = AcDoc.Blocks.Item(Tap.Name).AddLine(pbIK, pg)
            LBKm1 = LBK.Mirror(Pt1, Pt2)
            LB = AcDoc.Blocks.Item(Tap.Name).AddLine(pg, pDKp)
            LBKm11 = LB.Mirror(Pt1, Pt2)
            ' Unlike the first path, this line and its mirror are drawn in every mode. Modes 5 and
            ' 6 only change its layer below.
            LI = AcDoc.Blocks.Item(Tap.Name).AddLine(pgKl, pDKp)
            Multbohr = LI.Mirror(Pt1, Pt2)
            If Ueberstand < 0 Then
                If Verd = True Then
                    LBK.Layer = Layhi.Name
                    LBKm1.Layer = Layhi.Name
                    LB.Layer = Layhi.Name
                    LBKm11.Layer = Layhi.Name
                    LI.Layer = Layhi.Name
                    Multbohr.Layer = Layhi.Name
                Else
                    LBK.Layer = Laya.Name
                    LBKm1.Layer = Laya.Name
                    LB.Layer = Laya.Name
                    LBKm11.Layer = Laya.Name
                    LI.Layer = Laya.Name
                    Multbohr.Layer = Laya.Name
                End If
            Else
                LBK.Layer = Laya.Name
                LBKm1.Layer = Laya.Name
                LB.Layer = Laya.Name
                LBKm11.Layer = Laya.Name
                LI.Layer = Laya.Name
                Multbohr.Layer = Laya.Name
            End If
            ' In modes 5 and 6 this overrides the layer choice just made and puts all six outline
            ' lines on Layhi.
            If iK > 0 Then
                LI.Layer = Layhi.Name
                Multbohr.Layer = Layhi.Name
                LB.Layer = Layhi.Name
                LBKm11.Layer = Layhi.Name
                LBK.Layer = Layhi.Name
                LBKm1.Layer = Layhi.Name
            End If
            ' The pKl–pg lines exist only in mode 0. The cross line at pDKp is always drawn here,
            ' on Layme for mode 0 and on Layhi otherwise.
            If Verd = False Then
                If iK = 0 Then
                    LWandschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pKl, pg)
                    LWandschraubeK2 = LWandschraubeK1.Mirror(Pt1, Pt2)
                    LWandschraubeK1.Layer = Layme.Name
                    LWandschraubeK2.Layer = Layme.Name
                End If
                LbIKp = AcDoc.Blocks.Item(Tap.Name).AddLine(pDKp, (AcDoc.Utility.PolarPoint(pDKp, W - Math.PI / 2, Matrix(13) / 2)))
                Copy_LbIKp = LbIKp.Mirror(Pt1, Pt2)
                Select Case iK
                    Case 0
                        LbIKp.Layer = Layme.Name
                        Copy_LbIKp.Layer = Layme.Name
                    Case Else
                        LbIKp.Layer = Layhi.Name
                        Copy_LbIKp.Layer = Layhi.Name
                End Select
            Else
                ' With Verd set, the pKl–pg lines and the cross line are drawn only for a
                ' non-negative Ueberstand.
                If Ueberstand >= 0 Then
                    If iK = 0 Then
                        LWandschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pKl, pg)
                        LWandschraubeK2 = LWandschraubeK1.Mirror(Pt1, Pt2)
                        LWandschraubeK1.Layer = Layme.Name
                        LWandschraubeK2.Layer = Layme.Name
                    End If
                    LWandschraubeK2l = AcDoc.Blocks.Item(Tap.Name).AddLine(pDKp, (AcDoc.Utility.PolarPoint(pDKp, W - Math.PI / 2, Matrix(13) / 2)))
                    Copy_LWandschraubeK2l = LWandschraubeK2l.Mirror(Pt1, Pt2)
                    Select Case iK
                        Case 0
                            LWandschraubeK2l.Layer = Layme.Name
                            Copy_LWandschraubeK2l.Layer = Layme.Name
                        Case Else
                            LWandschraubeK2l.Layer = Layhi.Name
                            Copy_LWandschraubeK2l.Layer = Layhi.Name
                    End Select
                End If
            End If
            LpKernschraubeK1 = AcDoc.Blocks.Item(Tap.Name).AddLine(pgIKp, pgKl)
            LpKernschraubeK2 = LpKernschraubeK1.Mirror(Pt1, Pt2)
            LpKernschraubeK1.Layer = Layhi.Name
            LpKernschraubeK2.Layer = Layhi.Name
            LIh = AcDoc.Blocks.Item(Tap.Name).AddLine(pgK2, pgIKp)
            KopierIh = LIh.Mirror(Pt1, Pt2)
            ' This line runs from pgK2 to a point 0.476·Matrix(17)/2 beside pbK. It follows the
            ' same Verd layer rule as LIh.
            LbIp = AcDoc.Blocks.Item(Tap.Name).AddLine(pgK2, (AcDoc.Utility.PolarPoint(pbK, W + Math.PI / 2, 0.476 * Matrix(17) / 2)))
            LbNIp = LbIp.Mirror(Pt1, Pt2)
            If Verd = True Then
                LIh.Layer = Layhi.Name
                KopierIh.Layer = Layhi.Name
                LbIp.Layer = Layhi.Name
                LbNIp.Layer = Layhi.Name
            Else
                LIh.Layer = Laya.Name
                KopierIh.Layer = Laya.Name
                LbIp.Layer = Laya.Name
                LbNIp.Layer = Laya.Name
            End If
            If Verd = False Then
                LIKp = AcDoc.Blocks.Item(Tap.Name).AddLine(pgK, pgIK)
                Copy_LIKp = LIKp.Mirror(Pt1, Pt2)
                LIKp.Layer = Layme.Name
                Copy_LIKp.Layer = Layme.Name
            End If
        End If
        ' InsertBlock places new references on the active layer. Setting it here, and switching it
        ' between inserts below, decides the layer of each head part.
        If Verd = True Then
            AcDoc.ActiveLayer = Layhi
        Else
            AcDoc.ActiveLayer = Laya
        End If
        ' Only the listed DIN texts get head drawings, loaded from Blocksource. Any other Kopf
        ' inserts nothing. Each insert uses pbK as base, Matrix(18) as X scale, Matrix(17) as Y
        ' scale, 1 as Z scale and W as rotation.
        Select Case Kopf
            Case CStr("DIN 7991")
                STsource2 = Blocksource & "DIN 7991.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
                AcDoc.ActiveLayer = Layhi
                ' The second part of the DIN 7991 head is inserted on Layhi, after the first part
                ' on the layer chosen above.
                STsource2 = Blocksource & "DIN 7991 6kt.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
            Case CStr("DIN 963 A")
                STsource2 = Blocksource & "DIN 963 A.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
            Case CStr("DIN 964 A")
                STsource2 = Blocksource & "DIN 964 A.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
            Case CStr("DIN 965 A")
                STsource2 = Blocksource & "DIN 965 A.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
                AcDoc.ActiveLayer = Layhi
                STsource2 = Blocksource & "DIN 965 A Gew.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
            Case CStr("DIN 966 A")
                STsource2 = Blocksource & "DIN 966 A.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
                ' DIN 966 A uses three parts, switching to Layhi for the thread part and back to
                ' Laya for the last drawing.
                AcDoc.ActiveLayer = Layhi
                STsource2 = Blocksource & "DIN 966 A Gew.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
                AcDoc.ActiveLayer = Laya
                STsource2 = Blocksource & "DIN 966 A Linse.dwg"
                koerper = AcDoc.Blocks.Item(Tap.Name).InsertBlock(pbK, STsource2, Matrix(18), Matrix(17), 1.0#, W)
        End Select
        ' Draws a line along the axis from 3 units behind Pt1 to Matrix(14) + 3 past it. With
        ' Matrix(14) = 20 and W = 0, that runs from x = −3 to x = 23.
        pmf = AcDoc.Blocks.Item(Tap.Name).AddLine(pb, (AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3)))
        pmf.Layer = laylL.name
        ' Attributes are filled from defs into the definition before the block is inserted into
        ' model space.
        Attribute_Zuweisen(defs, Tap)
        ' The finished block is inserted at Pt1 with unit scale and zero rotation, because the
        ' rotation by W is already built into the geometry.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Werte, Tap.Name, 1.0#, 1.0#, 1.0#, 0)
' Reached on success too, by falling through. In that case Err.Number is 0 and nothing is shown.
Fehler:
        Select Case Err.Number
            Case 0
            Case Else
                ' Any other error is shown in a modal critical message box and then cleared, so
                ' the function returns normally to the caller.
                MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Senkmetrisch")
                Err.Clear()
        End Select
    End Function
#End Region
End Class
