' Draws a flat-head sheet-metal or facade screw as a new block definition and inserts it into
' model space. Dimensions come from Matrix and the D1/D2 text boxes, and the head type comes from
' Text_Kopf. The code builds each outline line above the axis Pt1–Pt2 and mirrors it across that
' axis, then adds a head block from a drawing file and a centre line. Scdef collects descriptive
' values for Attribute_Zuweisen before the reference is placed and kept in SchraubeBlock, and any
' runtime error jumps to L3 for a message box.
Imports System.Math
Imports Common.CommonModule
Imports Common.Language
Imports ZWCAD

Partial Public Class clsScrewdesigner
    Inherits UserControl

#Region " Declarations "

#End Region


#Region " Private Declarations "
#End Region

    Public Function Blechschraub_Flathead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        Dim Pt(2) As Double
        Dim D(2) As Double
        Dim A2, A3, A4, ANLLRD As ZcadLine
        Dim Stg01 As String
        Dim sc As Scdef
        Dim A8 As ZcadBlock
        Dim Y, Mid12, Mid13, Mid22, Mid23, Mid3 As Object
        Dim Aq, ANLLR, ANLLRU As ZcadLine
        Dim A10 As ZcadBlockReference
        Dim i As Short
        Dim txt As String
        Dim Layer_E As ZcadLayer
        Dim Layer_C As ZcadLayer
        Dim Layer_Ce As Object
        Dim anp1, anp2, anp3 As ZcadLine
        Dim anp12, anp32 As ZcadLine
        Dim anp13 As ZcadLine
        Dim KL_HT As Object
        Dim Layer_Ha As ZcadLayer
        Dim Layer_Hi As ZcadLayer
        Dim Typ As Object

        On Error GoTo L3

        ' Later steps put outline lines on E, Hi or HA and the centre line on Ce.
        Layer_E = Layer("S", "E", 0)
        Layer_Hi = Layer("S", "HI", 0)
        Layer_C = Layer("S", "C", 0)
        Layer_Ha = Layer("S", "HA", 0)
        Layer_Ce = Layer("S", "Ce", 0)

        ' sc.sTxt keeps the caption as shown, before the two facade captions are shortened to the
        ' codes that the Select Case blocks below match.
        txt = Text_Kopf.Text
        sc.sTxt = txt


        Select Case txt
            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                txt = "DIN FaSp"
            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                txt = "DIN FaSt"
        End Select

        Typ = Me.Tab_SC.Text
        sc.sBN = Matrix(2)
        sc.sTab = Typ

        sc.sü = Ueberstand
        sc.sD = Matrix(3)
        sc.sL = Matrix(14)
        sc.sOberf = Matrix(20)
        sc.SNR = 0

        ' The designation is cut to start at "DIN". Mid needs a start of 1 or more, so a caption
        ' without "DIN" raises an error that goes to L3.
        i = InStr(1, txt, "DIN")
        txt = Mid(txt, i)
        sc.sDIN = txt

        ' Material "St" becomes "Stahl", followed by the grade from Matrix(11) when that is
        ' present and non-empty; any other value is used unchanged.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Matrix(11).ToString <> "" Then
                    sc.sMat = "Stahl " & Matrix(11)
                Else
                    sc.sMat = "Stahl"
                End If
            Else
                sc.sMat = "Stahl"
            End If
        Else
            sc.sMat = Matrix(19)
        End If

        ' The name joins designation, diameter, length, material, surface, whole seconds since
        ' midnight and Nummer, e.g. "SC_SC_DIN 7981 C_4.2_13_Stahl_...", so designs of the same
        ' size drawn at different times get different names.
        Stg01 = "SC_SC_" & txt & "_" & Matrix(3) & "_" & Matrix(14) & "_" & sc.sMat & "_" & sc.sOberf & "_" & Fix(Microsoft.VisualBasic.DateAndTime.Timer) & "_" & Nummer

        sc.sName = Stg01

        Dim option_manual As Boolean = True
        ' Only these variants get a pointed tip; all others, including the F variants, end flat.
        Select Case txt
            Case "DIN 7971 C", "DIN 7981 C", "DIN 7976 C", "DIN FaSp"
                option_manual = False
        End Select


        D(1) = Convert.ToDouble(D1.Text)
        D(2) = Convert.ToDouble(D2.Text)

        ''start point shaft
        Dim Pp2 = AcDoc.Utility.PolarPoint(Pt1, W - PI, D(1) + D(2))

        ' Kopf
        Dim PU = AcDoc.Utility.PolarPoint(Pp2, W, Matrix(14))
        Dim PO = Pt2
        Dim PX = AcDoc.Utility.PolarPoint(Pp2, W + PI / 2, Matrix(4) / 2)

        Dim PX2 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(4) / 2)
        Dim PO2 = AcDoc.Utility.PolarPoint(PO, W + PI / 2, Matrix(4) / 2)


        ''starpoint tip
        Dim PO4 = AcDoc.Utility.PolarPoint(Pp2, W, Matrix(14) - Matrix(49))
        ' Example: with Pt1 at the origin, W = 0, D1 + D2 = 3 and length 13, Pp2 is (-3,0) and PU
        ' is (10,0). With a tip, Y lies Matrix(49)/Matrix(3)*Matrix(4) short of PU, so the line
        ' PU–Mid3 slants; in the manual case Y equals PU and that line is a square end.
        If Not option_manual Then
            '' Spitze
            Y = AcDoc.Utility.PolarPoint(Pp2, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))
        Else
            '' Spizte manual
            Y = PU
        End If


        ' Mid3 sits at radius Matrix(4)/2 at Y. The other points sit at radius Matrix(3)/2 at the
        ' shaft start, Pt1, Pt2 and PO4.
        Mid3 = AcDoc.Utility.PolarPoint(Y, W + PI / 2, Matrix(4) / 2)
        Mid13 = AcDoc.Utility.PolarPoint(Pp2, W + PI / 2, Matrix(3) / 2)
        Mid23 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(3) / 2)
        Mid22 = AcDoc.Utility.PolarPoint(PO, W + PI / 2, Matrix(3) / 2)
        Mid12 = AcDoc.Utility.PolarPoint(PO4, W + PI / 2, Matrix(3) / 2)

        ' Pt1 is late-bound, so its coordinates are copied into a Double array that serves as the
        ' block base point and the insertion point.
        For i = 0 To 2
            Pt(i) = Pt1(i)
        Next i

        ' Matrix(18) is also the head's X scale, so the centre line starts 3 units beyond it.
        Dim PO3 = AcDoc.Utility.PolarPoint(Pp2, W + PI, Matrix(18) + 3)
        ' Geometry is drawn in world coordinates with base point Pt1, so inserting at Pt with
        ' scale 1 and rotation 0 puts it back in place.
        A8 = AcDoc.Blocks.Add(Pt, Stg01)


        Aq = AcDoc.Blocks.Item(A8.Name).AddLine(PU, Mid3)
        ' Each line is mirrored across the line through Pt1 and Pt2, so those points must lie on
        ' the screw axis; each mirrored copy gets its layer set separately below.
        anp1 = Aq.Mirror(Pt1, Pt2)

        ANLLR = AcDoc.Blocks.Item(A8.Name).AddLine(Mid3, Mid12)
        anp2 = ANLLR.Mirror(Pt1, Pt2)


        A4 = AcDoc.Blocks.Item(A8.Name).AddLine(Mid22, Mid12)
        anp3 = A4.Mirror(Pt1, Pt2)

        ' When Verd is set, the Matrix(4)/2 line starts at Pt2 instead of Pt1.
        If Not Verd Then
            A2 = AcDoc.Blocks.Item(A8.Name).AddLine(PX2, Mid3)
            anp32 = A2.Mirror(Pt1, Pt2)
        Else
            A2 = AcDoc.Blocks.Item(A8.Name).AddLine(PO2, Mid3)
            anp32 = A2.Mirror(Pt1, Pt2)
        End If

        A2.Layer = Layer_Ha.Name
        anp32.Layer = Layer_Ha.Name

        ' The outer line from Pt1 to Pt2 goes on Hi when Verd is set and on E otherwise; the part
        ' from the shaft start to Pt1 always goes on Hi.
        ANLLRD = AcDoc.Blocks.Item(A8.Name).AddLine(Mid23, Mid22)
        anp12 = ANLLRD.Mirror(Pt1, Pt2)

        A3 = AcDoc.Blocks.Item(A8.Name).AddLine(Mid13, Mid23)
        A3.Layer = Layer_Hi.Name

        anp13 = A3.Mirror(Pt1, Pt2)
        anp13.Layer = Layer_Hi.Name

        If Verd Then
            ANLLRD.Layer = Layer_Hi.Name
            anp12.Layer = Layer_Hi.Name
        Else
            ANLLRD.Layer = Layer_E.Name
            anp12.Layer = Layer_E.Name
        End If

        ' The tip, taper and outer thread lines end up on Hi when Verd is set and on E otherwise.
        If Verd OrElse KL_HT < 0 Then
            If Verd Then
                Aq.Layer = Layer_Hi.Name
                anp1.Layer = Layer_Hi.Name
                ANLLR.Layer = Layer_Hi.Name
                anp2.Layer = Layer_Hi.Name
                A4.Layer = Layer_Hi.Name
                anp3.Layer = Layer_Hi.Name
            Else
                Aq.Layer = Layer_E.Name
                anp1.Layer = Layer_E.Name
                ANLLR.Layer = Layer_E.Name
                anp2.Layer = Layer_E.Name
                A4.Layer = Layer_E.Name
                anp3.Layer = Layer_E.Name
            End If
        Else
            Aq.Layer = Layer_E.Name
            anp1.Layer = Layer_E.Name
            ANLLR.Layer = Layer_E.Name
            anp2.Layer = Layer_E.Name
            A4.Layer = Layer_E.Name
            anp3.Layer = Layer_E.Name
        End If

        ' Head drawings are loaded from Blocksource at the shaft start and rotated by W. The 7976
        ' and facade heads take their Y scale from Matrix(10), the others from Matrix(17), and an
        ' unlisted designation gets no head.
        Select Case txt
            Case "DIN 7971 C", "DIN 7971 F"
                AcDoc.ActiveLayer = Layer_E
                Stg01 = Blocksource & "Blech DIN 7971.dwg"
                A10 = AcDoc.Blocks.Item(A8.Name).InsertBlock(Pp2, Stg01, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7981 C", "DIN 7981 F"
                AcDoc.ActiveLayer = Layer_E
                Stg01 = Blocksource & "Blech DIN 7981.dwg"
                A10 = AcDoc.Blocks.Item(A8.Name).InsertBlock(Pp2, Stg01, Matrix(18), Matrix(17), 1, W)
            Case "DIN 7976 C"
                AcDoc.ActiveLayer = Layer_E
                Stg01 = Blocksource & "Blech DIN 7976.dwg"
                A10 = AcDoc.Blocks.Item(A8.Name).InsertBlock(Pp2, Stg01, Matrix(18), Matrix(10), 1, W)
            Case "DIN FaSp", "DIN FaSt"
                AcDoc.ActiveLayer = Layer_E
                Stg01 = Blocksource & "Fassade.dwg"
                A10 = AcDoc.Blocks.Item(A8.Name).InsertBlock(Pp2, Stg01, Matrix(18), Matrix(10), 1, W)
        End Select

        ' The centre line runs from PO3 to 3 units past the shaft end.
        ANLLRU = AcDoc.Blocks.Item(A8.Name).AddLine(PO3, AcDoc.Utility.PolarPoint(Pp2, W, Matrix(14) + 3))
        ANLLRU.Layer = Layer_Ce.name


        Attribute_Zuweisen(sc, A8)

        SchraubeBlock = CType(AcDoc.ModelSpace, IZcadModelSpace).InsertBlock(Pt, A8.Name, 1, 1, 1, 0)

' The success path also falls through to L3; Err.Number is then 0, so no message appears.
L3:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " -Blechschraub_Flathead")
            Err.Clear()
        End If
    End Function

End Class
