' Draws a screw in the active ZWCAD document as a new block whose name comes from the passed screw
' data. Each outline point is a polar offset from one base point, either along the screw axis at
' angle W or across it, with distances read from the Matrix row. The routine first computes all
' points, then adds lines to the block and sets their layers, inserts head and drill-tip drawings
' from files under Blocksource, adds a center line, writes the attribute data and finally places
' one reference in model space. A runtime error at any step skips the rest and is reported in a
' message box.
Imports System.Math

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pt1 is the block base point, and with Pt2 it defines the axis used for mirroring; W is the
    ''' axis angle in radians; Verd selects which pair of inner lines is drawn and which layer A4
    ''' and A9 go on. Because text is ByRef, the caller's string is cut down to the part starting at
    ''' "DIN". Matrix supplies dimensions by fixed index: 13 and 4 are halved as widths, and 14
    ''' minus 235 gives the drill-tip position.
    ''' </summary>
    Public Function BohrFlathead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef text As String, ByRef Matrix As Object) As Object
        Dim o As Object
        Dim Bl As ZWCAD.ZcadBlock
        Dim blref As ZWCAD.ZcadBlockReference
        Dim z As Short
        Dim blName As Object
        Dim Bohrung As Object = Nothing
        Dim p1 As Object
        Dim p2 As Object
        Dim p3 As Object
        Dim p4 As Object
        Dim p5 As Object
        Dim p6 As Object
        Dim p7 As Object
        Dim p8 As Object
        Dim A1 As ZWCAD.ZcadLine
        Dim A2 As ZWCAD.ZcadLine
        Dim A3 As ZWCAD.ZcadLine
        Dim A4 As ZWCAD.ZcadLine
        Dim A5 As ZWCAD.ZcadLine
        Dim A6 As ZWCAD.ZcadLine
        Dim A7 As ZWCAD.ZcadLine
        Dim A8 As ZWCAD.ZcadLine
        Dim A9 As ZWCAD.ZcadLine
        Dim A10 As ZWCAD.ZcadLine
        Dim CenterLine As ZWCAD.ZcadLine
        Dim p9 As Object
        Dim p10 As Object
        Dim p11 As Object
        Dim p12 As Object
        Dim p13 As Object
        Dim p15 As ZWCAD.ZcadBlockReference
        Dim Pkt_temp1 As Object
        Dim PtA1 As Object
        Dim PtA2 As Object
        Dim PtA3 As Object
        Dim PtA4 As Object
        Dim PtA5 As Object
        Dim PtA6 As Object
        Dim T As Object
        Dim Schraubenschaft(2) As Double
        Dim BlockPosition(2) As Double
        Dim i As Short
        Dim iSC As Scdef = Nothing
        Dim strfile As String
        Dim blockname As String

        ' Any failure below, such as non-numeric text in D1 or D2, jumps to L0 to be reported; a
        ' normal run also falls through to L0, with Err.Number 0.
        On Error GoTo L0
        'Layer anhand der Übergabedaten definieren
        Dim L1 As ZWCAD.ZcadLayer = Layer("S", "E")
        Dim L2 As ZWCAD.ZcadLayer = Layer("S", "HI")
        Dim L3 As ZWCAD.ZcadLayer = Layer("S", "C")
        Dim L4 As ZWCAD.ZcadLayer = Layer("S", "HA")
        Dim L5 As Object = Layer("S", "Ce")

        ' iSC collects the values that Attribute_Zuweisen later writes into the block.
        iSC.sTxt = text 'Info Dimensions + Ablenkung + Rot oder Grad>
        blName = Tab_SC.Text
        iSC.sBN = Matrix(2)
        iSC.sTab = blName
        iSC.sü = Ueberstand
        iSC.sD = Matrix(3)  'in pos_D wird die Schraubengröße gespeichert
        iSC.sL = CDbl(Matrix(14))   'in pos_l wird die Schraubenlänge gespeichert
        iSC.sOberf = CStr(Matrix(20))
        iSC.SNR = 0


        'Din Nummer isolieren und Blockname erzeugen
        z = InStr(1, text, "DIN", CompareMethod.Binary)
        ' If text contains no "DIN", z is 0 and Mid raises an argument error, so nothing is drawn
        ' and the handler shows the message.
        text = Mid(text, z)
        iSC.sDIN = text

        If Matrix(19) = "St" Then
            iSC.sMat = "Stahl"
        Else
            iSC.sMat = Matrix(19) 'Edelstahl oder Kupfer
        End If

        ' The name joins type, size, length, material, surface, the whole seconds since midnight
        ' from Timer, and Nummer, so two calls in the same second with the same data and Nummer
        ' produce the same name.
        blockname = "SC_SC_" & text & "_" & Matrix(3) & "_" & Matrix(14) & "_" & iSC.sMat & "_" & iSC.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        iSC.sName = blockname
        'Ausgangswert
        Schraubenschaft(1) = System.Convert.ToDouble(D1.Text)              'Übergabe des durchgangslochs an Schraubenschaft pos1
        Schraubenschaft(2) = System.Convert.ToDouble(D2.Text)


        'neue Länge der Schraube wird berechnet und in True_New gespeichert
        Dim Hypo As Double = ((Matrix(13)) / 2) * 0.267949192
        Dim True_New As Object = Matrix(14) - Hypo - Matrix(235)

        T = (True_New + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2))   'Ablenkung

        Dim PKT8 = T + (0.267949192 * (Matrix(4)))
        Dim PKT9 = PKT8 + (0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4))

        ' The point is copied into a Double array so it can serve as both the block origin and the
        ' insertion point.
        For i = 0 To 2
            BlockPosition(i) = Pt1(i)                                           'BlockPosition gleich Pt1 setzen
        Next i
        ' Angle W - pi points against the axis direction, so the axis start lies D1+D2 behind Pt1.
        Pkt_temp1 = Common.AcDoc.Utility.PolarPoint(Pt1, W - pi, Schraubenschaft(1) + Schraubenschaft(2))

        PtA1 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, True_New)           'Punkte  praktisch Werte die als gezeichnet werden für die Schraube
        PtA2 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, T)
        PtA3 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, PKT8)
        PtA4 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, PKT9)
        PtA6 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, Matrix(14) - Matrix(235))
        PtA5 = Pt2
        ' Points offset at +pi/2 lie on one side of the axis and those at -pi/2 on the other.
        ' Offsets of Matrix(4)/2 and Matrix(13)/2 give the two outline widths, and p13 sits at the
        ' mean of those two half-widths.
        p1 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W + (pi / 2), Matrix(4) / 2)
        p2 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W - (pi / 2), Matrix(4) / 2)
        p3 = Common.AcDoc.Utility.PolarPoint(PtA5, W + (pi / 2), Matrix(4) / 2)
        p4 = Common.AcDoc.Utility.PolarPoint(PtA2, W + (pi / 2), Matrix(4) / 2)
        p5 = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W + (pi / 2), Matrix(13) / 2)
        p6 = Common.AcDoc.Utility.PolarPoint(Pt1, W + (pi / 2), Matrix(13) / 2)
        p7 = Common.AcDoc.Utility.PolarPoint(PtA5, W + (pi / 2), Matrix(13) / 2)
        p8 = Common.AcDoc.Utility.PolarPoint(PtA1, W + (pi / 2), Matrix(13) / 2)

        'Koordinaten für untere Linie
        p9 = Common.AcDoc.Utility.PolarPoint(PtA5, W - (pi / 2), Matrix(4) / 2)
        p10 = Common.AcDoc.Utility.PolarPoint(PtA3, W - (pi / 2), Matrix(4) / 2)
        p11 = Common.AcDoc.Utility.PolarPoint(PtA5, W - (pi / 2), Matrix(13) / 2)
        p12 = Common.AcDoc.Utility.PolarPoint(PtA3, W - (pi / 2), Matrix(13) / 2)
        p13 = Common.AcDoc.Utility.PolarPoint(PtA4, W - (pi / 2), Matrix(4) / 4 + Matrix(13) / 4)

        ' o is the center-line start, Matrix(18)+3 behind the axis start.
        o = Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W + pi, Matrix(18) + 3)

        'Kopf zeichnen bei Bedarf anpassen
        Bl = Common.AcDoc.Blocks.Add(BlockPosition, blockname)
        ' The block origin is Pt1, and the block is later inserted at Pt1 with scale 1 and
        ' rotation 0, so points computed in world coordinates land in place unchanged.
        A1 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p8, p13)        'obere Linie
        A2 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p12, p13)
        A3 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p7, p8)
        A4 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p6, p7)
        A5 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p5, p6)
        ' With Verd False, both inner lines start at the axis start via p1 and p2; with True, they
        ' start at Pt2 via p3 and p9.
        If Verd = False Then
            A6 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p1, p4)    'rechte Linie Versenkung
            A7 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p2, p10)
        Else
            A6 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p3, p4)    'rechte Linie Vollgewinde
            A7 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p9, p10)
        End If
        A8 = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(p11, p12)
        ' Mirror adds copies of A4 and A5 reflected across the line Pt1–Pt2, giving the opposite
        ' side without computing more points.
        A9 = A4.Mirror(Pt1, Pt2)  'obere gerade
        A10 = A5.Mirror(Pt1, Pt2)
        A1.Layer = L1.Name
        A2.Layer = L1.Name
        A3.Layer = L1.Name
        A5.Layer = L2.Name
        A6.Layer = L4.Name
        A7.Layer = L4.Name
        A8.Layer = L1.Name
        A10.Layer = L2.Name


        If Verd = True Then
            A4.Layer = L2.Name
            A9.Layer = L2.Name
        Else
            A4.Layer = L1.Name
            A9.Layer = L1.Name
        End If


        ' Only these four values of the cut text insert a head drawing; any other text leaves the
        ' head out. Scales differ by case: Matrix(18) with Matrix(17), Matrix(18) with Matrix(10),
        ' or 1.
        Select Case text
            Case "DIN 7504 N"
                ' Making L1 active before each insert places the new reference on that layer.
                Common.AcDoc.ActiveLayer = L1
                strfile = Blocksource & "Blech DIN 7981.dwg"
                p15 = Common.AcDoc.Blocks.Item(Bl.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, 0.0), strfile, Matrix(18), Matrix(17), 1.0, W)
            Case "DIN 7504 K"
                Common.AcDoc.ActiveLayer = L1
                strfile = Blocksource & "Blech DIN 6928.dwg"
                p15 = Common.AcDoc.Blocks.Item(Bl.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, 0.0), strfile, Matrix(18), Matrix(10), 1.0, W)
            Case "DIN FaBo"
                Common.AcDoc.ActiveLayer = L1
                strfile = Blocksource & "Fassade Bohr.dwg"
                p15 = Common.AcDoc.Blocks.Item(Bl.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, 0.0), strfile, Matrix(18), Matrix(10), 1.0, W)

            Case "DIN FaBoDi"
                Common.AcDoc.ActiveLayer = L1
                ' The comparison is exact, so only a Matrix(13) of exactly 6.3 selects the big
                ' file.
                If Matrix(13) = 6.3 Then
                    strfile = Blocksource & "Fassade Bohr Dicht big.dwg"
                Else
                    strfile = Blocksource & "Fassade Bohr Dicht small.dwg"
                End If
                p15 = Common.AcDoc.Blocks.Item(Bl.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, 0.0), strfile, 1.0, 1.0, 1.0, W)
        End Select


        ' Maps Matrix(13) to the number in the drill-tip file name; for example, 4.8 gives
        ' "Bohrspitze 48.dwg". 5.5 and 5.6 share 55, and any other value leaves Bohrung as
        ' Nothing, so the name carries no number.
        Select Case Matrix(13)
            Case 2.9
                Bohrung = 29
            Case 3.5
                Bohrung = 35
            Case 3.9
                Bohrung = 39
            Case 4.2
                Bohrung = 42
            Case 4.8
                Bohrung = 48
            Case 5.5
                Bohrung = 55
            Case 5.6
                Bohrung = 55
            Case 6.3
                Bohrung = 63
        End Select

        strfile = Blocksource & "Bohrspitze " & Bohrung & ".dwg"

        ' The tip below is inserted at Matrix(14) - Matrix(235) along the axis, the same distance
        ' as PtA6.
        Common.AcDoc.ActiveLayer = L1

        'dynamischen Block einfügen 
        blref = Common.AcDoc.Blocks.Item(Bl.Name).InsertBlock(Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, (Matrix(14) - Matrix(235))), strfile, 1.0, 1.0, 1.0, W)
        ' The line runs from o to 3 beyond Matrix(14), so it overhangs both ends of the screw.
        CenterLine = Common.AcDoc.Blocks.Item(Bl.Name).AddLine(o, Common.AcDoc.Utility.PolarPoint(Pkt_temp1, W, Matrix(14) + 3))
        CenterLine.Layer = L5.name
        ' Runs after all geometry is in place, so the attributes go into the finished definition.
        Attribute_Zuweisen(iSC, Bl) 'Attribut zuweisen


        ' The model-space reference is kept in SchraubeBlock for use outside this function.
        SchraubeBlock = Common.AcDoc.ModelSpace.InsertBlock(BlockPosition, Bl.Name, 1.0, 1.0, 1.0, 0.0)
L0:
        ' Also reached after a normal run; only a set error number continues to the message.
        If Err.Number = 0 Then Exit Function


        ' The title names this function, so the message shows where the error arose.
        MsgBox(Err.Number & Space(1) + Err.Description, vbSystemModal Or vbCritical, txScrewdesigner & " - BohrFlathead")


        'When you call err.clear, the err.description will lose its value.

        Err.Clear()

    End Function


End Class
