' Builds a named block definition for a screw laid out along angle W from Pt1, fills it with
' contour lines, inserts library drawings chosen by the head text, attaches attributes and places
' one reference in model space, kept in SchraubeBlock. Form controls (Text_M_1, Text_M_2, Tab_SC,
' Text_Kopf, D3–D6) and Matrix supply the values, and Matrix(6) picks one of two drawing branches:
' a positive value, or "0"/empty. Every contour line except the final axis line is added once and
' then mirrored about the line Pt1–Pt2, so both halves come from one set of points. Layers depend
' on Verd, on the sign of Ueberstand and on the flag i taken from the nut texts. Any runtime error
' jumps to L0, where it is shown in a message box and cleared.
Partial Public Class clsScrewdesigner
    Inherits UserControl

#Region "Senkmetrisch"
    ''' <summary>
    ''' Pt1 is the origin that every axial offset is measured from, W is the angle in radians passed
    ''' to each PolarPoint call, and Pt1 with Pt2 defines the mirror line. Matrix is read
    ''' late-bound, so its entries are compared both to strings and to numbers. Nothing is assigned
    ''' to the function name, so callers get Nothing; the real results are the new block definition
    ''' and SchraubeBlock.
    ''' </summary>
    Function Senkmetrisch(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        Dim DIN As Int16
        Dim SollLinieKopfLSVer As ZWCAD.ZcadLine
        Dim Punkt1
        Dim Wert(6) As Double
        Dim SollLinieKopfF
        Dim i As Int16
        Dim Pkt As Int16
        Dim Shw As ZWCAD.ZcadBlockReference
        Dim SollLinieHMitte As ZWCAD.ZcadLine
        Dim SollLinieKopfSK1Ver As ZWCAD.ZcadLine
        Dim SollLinieHMitteRelativMitte As ZWCAD.ZcadLine
        Dim SollLinieKopfHMitteRelativMitte As ZWCAD.ZcadLine
        Dim SollLinieKopfSK1RelativMitte
        Dim SollLinieKopfHMitteVerRelativMitte
        Dim SollLinieKopfLSRelativMitte
        Dim SollLinieKopfHSRelativMitte
        Dim SollLinieExtern1RelativMitte
        Dim SollLinieKopfHSVerRelativMitte
        Dim SollLinieExternRelativMitte
        Dim SollLinieKopfHMitte As ZWCAD.ZcadLine
        Dim SollLinieKopfSK1VerRelativMitte
        Dim SollLinieKopfSK1 As ZWCAD.ZcadLine
        Dim SollLinieKopfHMitteVer As ZWCAD.ZcadLine
        Dim SollLinieKopfLS As ZWCAD.ZcadLine
        Dim SollLinieKopfHS As ZWCAD.ZcadLine
        Dim SollLinieExtern1 As ZWCAD.ZcadLine
        Dim SollLinieKopfHSVer As ZWCAD.ZcadLine
        Dim SollLinieExtern As ZWCAD.ZcadLine
        Dim Layer_S_Ce
        Dim Layer_S_C As ZWCAD.ZcadLayer
        Dim Layer_S_E As ZWCAD.ZcadLayer
        Dim Layer_S_HA As ZWCAD.ZcadLayer
        Dim Layer_S_HI As ZWCAD.ZcadLayer
        Dim ObjPunkt
        Dim Punkt4
        Dim HF
        Dim KopfPunkt1
        Dim KopfPunkt2
        Dim Punkt3
        Dim SollLinieKopfF1
        Dim Punkt5
        Dim PtHS
        Dim PtIns1
        Dim PtIns2
        Dim SenkPunkt
        Dim TMittepunkt
        Dim Punkt2
        Dim GewAnfPunkt
        Dim GewEndPunkt
        Dim Pt(2) As Double
        Dim BlockName As String
        Dim Schraube As Scdef
        Dim blkRecId As ZWCAD.ZcadBlock = Nothing
        Dim Name As String
        Dim Tab
        Dim Kopf As String

        ' Schraube is filled field by field below and handed to Attribute_Zuweisen once all
        ' geometry exists.
        Schraube = Nothing

        i = 0

        ' From here on, any error skips all remaining steps and goes straight to the message at
        ' L0; objects already added to the block stay there.
        On Error GoTo L0

        ' These layers are reused by name for every line; Layer_S_Ce is used only for the final
        ' axis line.
        Layer_S_E = Layer("S", "E", 0)
        Layer_S_HI = Layer("S", "HI", 0)
        Layer_S_C = Layer("S", "C", 0)
        Layer_S_HA = Layer("S", "HA", 0)
        Layer_S_Ce = Layer("S", "Ce", 0)
        ' Text_M_2 is checked after Text_M_1, so when both contain the substring, i ends as 6.
        ' Later checks treat 0 apart from 5 and 6 (i < 1, i > 0, i = 0), and 5 behaves like 0 only
        ' in the length sums of Case 0, 5.
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
            i = 5
        End If
        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
            i = 6
        End If
        Tab = Tab_SC.Text

        Schraube.sTab = Tab

        Kopf = Text_Kopf.Text
        Schraube.sTxt = Kopf
        Schraube.sTxt = Kopf
        ' Kopf is cut so it starts at "DIN". For example, "Senkschraube DIN 7991" becomes "DIN
        ' 7991", the form the Select Case on Kopf near the end compares against. Without "DIN",
        ' InStr gives 0 and Mid raises an error for a start of 0, which lands at L0 before
        ' anything is drawn.
        DIN = InStr(1, Kopf, "DIN")
        Kopf = Mid(Kopf, DIN)

        Schraube.sDIN = Kopf
        ' Steel gets Matrix(11) appended when present, so Matrix(11) = "8.8" gives "Stahl 8.8". A
        ' missing or empty entry gives just "Stahl", and any other Matrix(19) is used as it
        ' stands.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Matrix(11).ToString() <> "" Then
                    Schraube.sMat = "Stahl " & Matrix(11)
                Else
                    Schraube.sMat = "Stahl"
                End If
            Else
                Schraube.sMat = "Stahl"
            End If
        Else
            Schraube.sMat = Matrix(19)
        End If
        Schraube.sBN = Matrix(2)
        Schraube.sD = Matrix(3)
        Schraube.sL = Matrix(14)
        Schraube.sOberf = Matrix(20)

        ' The name joins head, Matrix(3), Matrix(14), material, surface, the whole seconds of
        ' DateAndTime.Timer and Nummer with underscores. The Timer part changes once per second,
        ' so two calls in the same second with equal values and Nummer build the same name.
        Name = "SC_SC_" & Kopf & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Schraube.sMat & "_" & Schraube.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        Schraube.sName = Name

        Schraube.sü = Ueberstand

        Wert(3) = Convert.ToDouble(D3.Text)
        Wert(4) = Convert.ToDouble(D4.Text)
        Wert(5) = Convert.ToDouble(D5.Text)
        Wert(6) = Convert.ToDouble(D6.Text)

        ' This branch handles a positive Matrix(6), drawing the section between ObjPunkt and
        ' PtIns2 with the Extern lines. Convert.ToString keeps an empty entry away from the
        ' numeric test. "0" or empty falls to the Select Case below instead, so at most one branch
        ' draws.
        If Convert.ToString(Matrix(6)) <> "" Then
            If Matrix(6) > 0 Then
                ' Points come from PolarPoint(base, angle, distance). W runs along the axis, W +
                ' π/2 steps sideways from it and W + π goes back toward Pt1. ObjPunkt lies
                ' Matrix(18) and PtHS lies Matrix(14) from Pt1 along W.
                ObjPunkt = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
                PtHS = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
                PtIns1 = Pt2
                ' PtIns2 lies Matrix(6) beyond ObjPunkt along W; Punkt2 and KopfPunkt1 stand
                ' Matrix(4)/2 and Matrix(13)/2 beside it.
                PtIns2 = AcDoc.Utility.PolarPoint(ObjPunkt, W, Matrix(6))
                TMittepunkt = AcDoc.Utility.PolarPoint(ObjPunkt, W + 1.5707963267948966, (Matrix(4) / 2))
                Punkt2 = AcDoc.Utility.PolarPoint(PtIns2, W + 1.5707963267948966, (Matrix(4) / 2))
                GewAnfPunkt = AcDoc.Utility.PolarPoint(PtIns1, W + 1.5707963267948966, (Matrix(4) / 2))
                ' In this branch GewEndPunkt always adds all four Wert values, whatever i is.
                GewEndPunkt = AcDoc.Utility.PolarPoint(GewAnfPunkt, W, (Wert(3) + Wert(4) + Wert(5) + Wert(6)))

                Punkt4 = AcDoc.Utility.PolarPoint(PtHS, W + 1.5707963267948966, (Matrix(4) / 2))
                HF = AcDoc.Utility.PolarPoint(ObjPunkt, W + 1.5707963267948966, (Matrix(13) / 2))
                KopfPunkt1 = AcDoc.Utility.PolarPoint(PtIns2, W + 1.5707963267948966, (Matrix(13) / 2))
                ' KopfPunkt2 moves half the width difference along W. With Matrix(13) = 10 and
                ' Matrix(4) = 6 it sits 2 beyond KopfPunkt1, so the line from Punkt2 (3 sideways)
                ' to it (5 sideways) rises 2 over 2.
                KopfPunkt2 = AcDoc.Utility.PolarPoint(KopfPunkt1, W, ((Matrix(13)) - (Matrix(4))) / 2)
                Punkt3 = AcDoc.Utility.PolarPoint(PtIns1, W + 1.5707963267948966, (Matrix(13) / 2))
                Select Case i
                    Case 0, 5
                        ' Only i = 6 drops Wert(6) from the distance between Punkt3 and
                        ' SollLinieKopfF1.
                        SollLinieKopfF1 = AcDoc.Utility.PolarPoint(Punkt3, W, Wert(3) + Wert(4) + Wert(5) + Wert(6))
                    Case 6
                        SollLinieKopfF1 = AcDoc.Utility.PolarPoint(Punkt3, W, Wert(3) + Wert(4) + Wert(5))
                End Select

                SollLinieKopfF = AcDoc.Utility.PolarPoint(PtHS, W + 1.5707963267948966, (Matrix(13) / 2))
                ' Punkt5 lies Matrix(13)/2 beside PtHS and then (Matrix(13) − Matrix(4))/2 back
                ' toward Pt1. With 10 and 6 that is 5 sideways and 2 back. Punkt4 is 3 sideways at
                ' PtHS, so the line Punkt4–Punkt5 steps 2 over 2.
                Punkt5 = AcDoc.Utility.PolarPoint(SollLinieKopfF, W + 3.141592653589793, ((Matrix(13)) - (Matrix(4))) / 2)

                ' Pt1 arrives as an Object; its three coordinates are copied into the Double array
                ' Pt, which is the block base point and later the insertion point.
                For Pkt = 0 To 2
                    Pt(Pkt) = Pt1(Pkt)
                Next Pkt


                ' Punkt1 is Matrix(18) + 3 back from ObjPunkt, which puts it 3 before Pt1 on the
                ' axis, where the final axis line starts.
                Punkt1 = AcDoc.Utility.PolarPoint(ObjPunkt, W + 3.141592653589793, (Matrix(18) + 3))


                ' With these points merged onto Punkt4 and Punkt5, the later lines
                ' Punkt3–SollLinieKopfF1, SollLinieKopfF1–Punkt5 and GewEndPunkt–Punkt4 have zero
                ' length.
                If Ueberstand < 0 Then
                    'Übertsnad negativ => Standardschraubenausrichtung verdreht um 180°
                    Punkt3 = Punkt5
                    SollLinieKopfF1 = Punkt5
                    GewEndPunkt = Punkt4
                    GewAnfPunkt = Punkt4
                End If


                ' The definition gets base point Pt, and lines are added in drawing coordinates.
                ' Inserting it at the same Pt with scale 1 and rotation 0 therefore puts them
                ' exactly where they were computed.
                blkRecId = AcDoc.Blocks.Add(Pt, Name)

                SollLinieHMitte = AcDoc.Blocks.Item(blkRecId.Name).AddLine(PtHS, Punkt4)
                ' Mirror about the line through Pt1 and Pt2 adds a copy on the far side. Original
                ' and copy each get a layer below, so layer assignments come in pairs.
                SollLinieHMitteRelativMitte = SollLinieHMitte.Mirror(Pt1, Pt2)
                SollLinieKopfHMitte = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt4, Punkt5)
                SollLinieKopfHMitteRelativMitte = SollLinieKopfHMitte.Mirror(Pt1, Pt2)


                ' With i limited to 0, 5 or 6, i < 1 means no nut flag. The layer steps below
                ' repeat this test because SollLinieKopfSK1 is unset otherwise.
                If i < 1 Then
                    SollLinieKopfSK1 = AcDoc.Blocks.Item(blkRecId.Name).AddLine(SollLinieKopfF1, Punkt5)
                    SollLinieKopfSK1RelativMitte = SollLinieKopfSK1.Mirror(Pt1, Pt2)
                End If

                ' In this branch only a negative Ueberstand with Verd set puts these lines on
                ' Layer_S_HI; every other case uses Layer_S_E.
                If Ueberstand < 0 Then
                    If Verd = True Then
                        SollLinieHMitte.Layer = Layer_S_HI.Name
                        SollLinieHMitteRelativMitte.Layer = Layer_S_HI.Name
                        SollLinieKopfHMitte.Layer = Layer_S_HI.Name
                        SollLinieKopfHMitteRelativMitte.Layer = Layer_S_HI.Name
                        If i < 1 Then
                            SollLinieKopfSK1.Layer = Layer_S_HI.Name
                            SollLinieKopfSK1RelativMitte.Layer = Layer_S_HI.Name
                        End If
                    Else
                        SollLinieHMitte.Layer = Layer_S_E.Name
                        SollLinieHMitteRelativMitte.Layer = Layer_S_E.Name
                        SollLinieKopfHMitte.Layer = Layer_S_E.Name
                        SollLinieKopfHMitteRelativMitte.Layer = Layer_S_E.Name
                        If i < 1 Then
                            SollLinieKopfSK1.Layer = Layer_S_E.Name
                            SollLinieKopfSK1RelativMitte.Layer = Layer_S_E.Name
                        End If
                    End If
                Else
                    SollLinieHMitte.Layer = Layer_S_E.Name
                    SollLinieHMitteRelativMitte.Layer = Layer_S_E.Name
                    SollLinieKopfHMitte.Layer = Layer_S_E.Name
                    SollLinieKopfHMitteRelativMitte.Layer = Layer_S_E.Name
                    If i < 1 Then
                        SollLinieKopfSK1.Layer = Layer_S_E.Name
                        SollLinieKopfSK1RelativMitte.Layer = Layer_S_E.Name
                    End If
                End If

                ' The HA lines are skipped only when Verd is set and Ueberstand is negative; Verd
                ' with Ueberstand >= 0 still gets them.
                If Not Verd = True Then


                    SollLinieKopfHMitteVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(GewEndPunkt, Punkt4)
                    SollLinieKopfHMitteVerRelativMitte = SollLinieKopfHMitteVer.Mirror(Pt1, Pt2)

                    ' The line starts at Punkt5, Matrix(13)/2 beside the axis, and runs
                    ' Matrix(13)/2 at W − π/2 back toward it, so it ends on the axis.
                    SollLinieKopfSK1Ver = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt5, AcDoc.Utility.PolarPoint(Punkt5, W - 1.5707963267948966, (Matrix(13) / 2)))
                    SollLinieKopfSK1VerRelativMitte = SollLinieKopfSK1Ver.Mirror(Pt1, Pt2)

                    SollLinieKopfHMitteVer.Layer = Layer_S_HA.Name
                    SollLinieKopfHMitteVerRelativMitte.Layer = Layer_S_HA.Name
                    SollLinieKopfSK1Ver.Layer = Layer_S_HA.Name
                    SollLinieKopfSK1VerRelativMitte.Layer = Layer_S_HA.Name
                Else
                    If Ueberstand >= 0 Then
                        SollLinieKopfHMitteVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(GewEndPunkt, Punkt4)
                        SollLinieKopfHMitteVerRelativMitte = SollLinieKopfHMitteVer.Mirror(Pt1, Pt2)

                        SollLinieKopfSK1Ver = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt5, AcDoc.Utility.PolarPoint(Punkt5, W - 1.5707963267948966, (Matrix(13) / 2)))
                        SollLinieKopfSK1VerRelativMitte = SollLinieKopfSK1Ver.Mirror(Pt1, Pt2)

                        SollLinieKopfHMitteVer.Layer = Layer_S_HA.Name
                        SollLinieKopfHMitteVerRelativMitte.Layer = Layer_S_HA.Name
                        SollLinieKopfSK1Ver.Layer = Layer_S_HA.Name
                        SollLinieKopfSK1VerRelativMitte.Layer = Layer_S_HA.Name
                    End If
                End If


                ' This line is drawn whatever Verd and i are, and always lands on Layer_S_HI.
                SollLinieKopfLS = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt3, SollLinieKopfF1)
                SollLinieKopfLSRelativMitte = SollLinieKopfLS.Mirror(Pt1, Pt2)


                SollLinieKopfLS.Layer = Layer_S_HI.Name
                SollLinieKopfLSRelativMitte.Layer = Layer_S_HI.Name


                ' HF and Punkt3 both stand Matrix(13)/2 beside their base points, ObjPunkt and
                ' PtIns1.
                SollLinieKopfHS = AcDoc.Blocks.Item(blkRecId.Name).AddLine(HF, Punkt3)
                SollLinieKopfHSRelativMitte = SollLinieKopfHS.Mirror(Pt1, Pt2)
                If Verd = True Then
                    SollLinieKopfHS.Layer = Layer_S_HI.Name
                    SollLinieKopfHSRelativMitte.Layer = Layer_S_HI.Name
                Else
                    SollLinieKopfHS.Layer = Layer_S_E.Name
                    SollLinieKopfHSRelativMitte.Layer = Layer_S_E.Name
                End If

                ' The Extern lines outline the Matrix(6) section near PtIns2 and are drawn only
                ' without Verd, all on Layer_S_HA.
                If Not Verd = True Then


                    SollLinieExtern1 = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt2, GewAnfPunkt)
                    SollLinieExtern1RelativMitte = SollLinieExtern1.Mirror(Pt1, Pt2)

                    SollLinieKopfHSVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt2, KopfPunkt2)
                    SollLinieKopfHSVerRelativMitte = SollLinieKopfHSVer.Mirror(Pt1, Pt2)

                    SollLinieExtern = AcDoc.Blocks.Item(blkRecId.Name).AddLine(PtIns2, KopfPunkt1)
                    SollLinieExternRelativMitte = SollLinieExtern.Mirror(Pt1, Pt2)


                    SollLinieExtern1.Layer = Layer_S_HA.Name
                    SollLinieExtern1RelativMitte.Layer = Layer_S_HA.Name


                    SollLinieKopfHSVer.Layer = Layer_S_HA.Name
                    SollLinieKopfHSVerRelativMitte.Layer = Layer_S_HA.Name


                    SollLinieExtern.Layer = Layer_S_HA.Name
                    SollLinieExternRelativMitte.Layer = Layer_S_HA.Name
                End If
            End If
        End If



        ' This branch handles Matrix(6) of "0" or empty and draws the head edge through SenkPunkt
        ' instead of the PtIns2 section.
        Select Case Matrix(6)
            Case "0", ""


                ObjPunkt = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
                PtHS = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
                PtIns1 = Pt2
                TMittepunkt = AcDoc.Utility.PolarPoint(ObjPunkt, W + 1.5707963267948966, (Matrix(4) / 2))
                GewAnfPunkt = AcDoc.Utility.PolarPoint(PtIns1, W + 1.5707963267948966, (Matrix(4) / 2))
                ' Unlike the first branch, GewEndPunkt here drops Wert(6) for i = 6.
                Select Case i
                    Case 0, 5
                        GewEndPunkt = AcDoc.Utility.PolarPoint(GewAnfPunkt, W, Wert(3) + Wert(4) + Wert(5) + Wert(6))
                    Case 6
                        GewEndPunkt = AcDoc.Utility.PolarPoint(GewAnfPunkt, W, Wert(3) + Wert(4) + Wert(5))
                End Select

                Punkt4 = AcDoc.Utility.PolarPoint(PtHS, W + 1.5707963267948966, (Matrix(4) / 2))
                HF = AcDoc.Utility.PolarPoint(ObjPunkt, W + 1.5707963267948966, (Matrix(13) / 2))
                ' SenkPunkt moves from HF along W by (Matrix(13) − 0.476·Matrix(17))/2. For
                ' Matrix(13) = 10 and Matrix(17) = 5 that is (10 − 2.38)/2 = 3.81.
                SenkPunkt = AcDoc.Utility.PolarPoint(HF, W, ((Matrix(13) - 0.476 * Matrix(17)) / 2))

                Punkt3 = AcDoc.Utility.PolarPoint(PtIns1, W + 1.5707963267948966, (Matrix(13) / 2))
                ' Both cases give Punkt3, so in this branch SollLinieKopfLS below has zero length.
                Select Case i
                    Case 0, 5
                        SollLinieKopfF1 = Punkt3
                    Case 6
                        SollLinieKopfF1 = Punkt3
                End Select


                SollLinieKopfF = AcDoc.Utility.PolarPoint(PtHS, W + 1.5707963267948966, (Matrix(13) / 2))
                Punkt5 = AcDoc.Utility.PolarPoint(SollLinieKopfF, W + 3.141592653589793, ((Matrix(13)) - (Matrix(4))) / 2)

                For Pkt = 0 To 2
                    Pt(Pkt) = Pt1(Pkt)
                Next Pkt
                Punkt1 = AcDoc.Utility.PolarPoint(ObjPunkt, W + 3.141592653589793, (Matrix(18) + 3))

                If Ueberstand < 0 Then
                    'Übertsnad negativ => Standardschraubenausrichtung verdreht um 180°
                    Punkt3 = Punkt5
                    SollLinieKopfF1 = Punkt5
                    GewEndPunkt = Punkt4
                    GewAnfPunkt = Punkt4

                End If

                blkRecId = AcDoc.Blocks.Add(Pt, Name)

                SollLinieHMitte = AcDoc.Blocks.Item(blkRecId.Name).AddLine(PtHS, Punkt4)
                SollLinieHMitteRelativMitte = SollLinieHMitte.Mirror(Pt1, Pt2)
                SollLinieKopfHMitte = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt4, Punkt5)
                SollLinieKopfHMitteRelativMitte = SollLinieKopfHMitte.Mirror(Pt1, Pt2)
                ' Unlike the first branch, SollLinieKopfSK1 is always drawn here, so the i > 0
                ' step below can set its layer.
                SollLinieKopfSK1 = AcDoc.Blocks.Item(blkRecId.Name).AddLine(SollLinieKopfF1, Punkt5)
                SollLinieKopfSK1RelativMitte = SollLinieKopfSK1.Mirror(Pt1, Pt2)

                If Ueberstand < 0 Then
                    If Verd = True Then
                        SollLinieHMitte.Layer = Layer_S_HI.Name
                        SollLinieHMitteRelativMitte.Layer = Layer_S_HI.Name
                        SollLinieKopfHMitte.Layer = Layer_S_HI.Name
                        SollLinieKopfHMitteRelativMitte.Layer = Layer_S_HI.Name
                        SollLinieKopfSK1.Layer = Layer_S_HI.Name
                        SollLinieKopfSK1RelativMitte.Layer = Layer_S_HI.Name
                    Else
                        SollLinieHMitte.Layer = Layer_S_E.Name
                        SollLinieHMitteRelativMitte.Layer = Layer_S_E.Name
                        SollLinieKopfHMitte.Layer = Layer_S_E.Name
                        SollLinieKopfHMitteRelativMitte.Layer = Layer_S_E.Name
                        SollLinieKopfSK1.Layer = Layer_S_E.Name
                        SollLinieKopfSK1RelativMitte.Layer = Layer_S_E.Name
                    End If
                Else
                    SollLinieHMitte.Layer = Layer_S_E.Name
                    SollLinieHMitteRelativMitte.Layer = Layer_S_E.Name
                    SollLinieKopfHMitte.Layer = Layer_S_E.Name
                    SollLinieKopfHMitteRelativMitte.Layer = Layer_S_E.Name
                    SollLinieKopfSK1.Layer = Layer_S_E.Name
                    SollLinieKopfSK1RelativMitte.Layer = Layer_S_E.Name
                End If

                ' This runs after the layer choice above and overrides it. With a nut flag, the
                ' three lines and their mirrors end on Layer_S_HI whatever Verd and Ueberstand
                ' are.
                If i > 0 Then
                    SollLinieKopfSK1.Layer = Layer_S_HI.Name
                    SollLinieKopfSK1RelativMitte.Layer = Layer_S_HI.Name
                    SollLinieKopfHMitte.Layer = Layer_S_HI.Name
                    SollLinieKopfHMitteRelativMitte.Layer = Layer_S_HI.Name
                    SollLinieHMitte.Layer = Layer_S_HI.Name
                    SollLinieHMitteRelativMitte.Layer = Layer_S_HI.Name
                End If

                ' The GewEndPunkt–Punkt4 line is added only for i = 0. The line from Punkt5 to the
                ' axis is always added, on Layer_S_HA for i = 0 and Layer_S_HI otherwise.
                If Not Verd = True Then
                    If i = 0 Then
                        SollLinieKopfHMitteVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(GewEndPunkt, Punkt4)
                        SollLinieKopfHMitteVerRelativMitte = SollLinieKopfHMitteVer.Mirror(Pt1, Pt2)

                        SollLinieKopfHMitteVer.Layer = Layer_S_HA.Name
                        SollLinieKopfHMitteVerRelativMitte.Layer = Layer_S_HA.Name
                    End If

                    SollLinieKopfHSVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt5, AcDoc.Utility.PolarPoint(Punkt5, W - 1.5707963267948966, (Matrix(13) / 2)))
                    SollLinieKopfHSVerRelativMitte = SollLinieKopfHSVer.Mirror(Pt1, Pt2)

                    Select Case i
                        Case 0
                            SollLinieKopfHSVer.Layer = Layer_S_HA.Name
                            SollLinieKopfHSVerRelativMitte.Layer = Layer_S_HA.Name
                        Case Else
                            SollLinieKopfHSVer.Layer = Layer_S_HI.Name
                            SollLinieKopfHSVerRelativMitte.Layer = Layer_S_HI.Name
                    End Select

                Else
                    ' With Verd set, the same lines appear only for Ueberstand >= 0, stored in
                    ' SollLinieKopfSK1Ver instead of SollLinieKopfHSVer.
                    If Ueberstand >= 0 Then
                        If i = 0 Then
                            SollLinieKopfHMitteVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(GewEndPunkt, Punkt4)
                            SollLinieKopfHMitteVerRelativMitte = SollLinieKopfHMitteVer.Mirror(Pt1, Pt2)

                            SollLinieKopfHMitteVer.Layer = Layer_S_HA.Name
                            SollLinieKopfHMitteVerRelativMitte.Layer = Layer_S_HA.Name
                        End If
                        SollLinieKopfSK1Ver = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt5, AcDoc.Utility.PolarPoint(Punkt5, W - 1.5707963267948966, (Matrix(13) / 2)))
                        SollLinieKopfSK1VerRelativMitte = SollLinieKopfSK1Ver.Mirror(Pt1, Pt2)

                        Select Case i
                            Case 0
                                SollLinieKopfSK1Ver.Layer = Layer_S_HA.Name
                                SollLinieKopfSK1VerRelativMitte.Layer = Layer_S_HA.Name
                            Case Else
                                SollLinieKopfSK1Ver.Layer = Layer_S_HI.Name
                                SollLinieKopfSK1VerRelativMitte.Layer = Layer_S_HI.Name
                        End Select

                    End If
                End If

                ' Both ends equal Punkt3, or Punkt5 for a negative Ueberstand, so this line and
                ' its mirror have zero length.
                SollLinieKopfLS = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt3, SollLinieKopfF1)
                SollLinieKopfLSRelativMitte = SollLinieKopfLS.Mirror(Pt1, Pt2)


                SollLinieKopfLS.Layer = Layer_S_HI.Name
                SollLinieKopfLSRelativMitte.Layer = Layer_S_HI.Name
                SollLinieKopfHS = AcDoc.Blocks.Item(blkRecId.Name).AddLine(SenkPunkt, Punkt3)
                SollLinieKopfHSRelativMitte = SollLinieKopfHS.Mirror(Pt1, Pt2)
                ' SollLinieExtern ends 0.476·Matrix(17)/2 beside ObjPunkt; with the numbers above,
                ' that is 1.19, half of 2.38.
                SollLinieExtern = AcDoc.Blocks.Item(blkRecId.Name).AddLine(SenkPunkt, AcDoc.Utility.PolarPoint(ObjPunkt, W + 1.5707963267948966, ((0.476 * Matrix(17)) / 2)))
                SollLinieExternRelativMitte = SollLinieExtern.Mirror(Pt1, Pt2)

                If Verd = True Then
                    SollLinieKopfHS.Layer = Layer_S_HI.Name
                    SollLinieKopfHSRelativMitte.Layer = Layer_S_HI.Name
                    SollLinieExtern.Layer = Layer_S_HI.Name
                    SollLinieExternRelativMitte.Layer = Layer_S_HI.Name
                Else
                    SollLinieKopfHS.Layer = Layer_S_E.Name
                    SollLinieKopfHSRelativMitte.Layer = Layer_S_E.Name
                    SollLinieExtern.Layer = Layer_S_E.Name
                    SollLinieExternRelativMitte.Layer = Layer_S_E.Name

                End If

                If Not Verd = True Then
                    ' TMittepunkt and GewAnfPunkt stand Matrix(4)/2 beside ObjPunkt and PtIns1.
                    SollLinieExtern1 = AcDoc.Blocks.Item(blkRecId.Name).AddLine(TMittepunkt, GewAnfPunkt)
                    SollLinieExtern1RelativMitte = SollLinieExtern1.Mirror(Pt1, Pt2)

                    SollLinieExtern1.Layer = Layer_S_HA.Name
                    SollLinieExtern1RelativMitte.Layer = Layer_S_HA.Name
                End If
        End Select


        ' Inserted references take the active layer, so it is set before each InsertBlock. The
        ' document keeps whatever layer the last step chose.
        If Verd = True Then
            AcDoc.ActiveLayer = Layer_S_HI
        Else
            AcDoc.ActiveLayer = Layer_S_E
        End If

        ' Only the five listed heads insert library drawings; any other Kopf adds none. Matrix(18)
        ' and Matrix(17) are the X and Y scales, Z scale is 1 and rotation is W. Blocksource is
        ' prefixed to each file name.
        Select Case Kopf
            Case "DIN 7991"
                BlockName = Blocksource & "DIN 7991.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                    BlockName, Matrix(18), Matrix(17), 1, W)
                ' The second DIN 7991 drawing goes on Layer_S_HI regardless of Verd.
                AcDoc.ActiveLayer = Layer_S_HI
                BlockName = Blocksource & "DIN 7991 6kt.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                   BlockName, Matrix(18), Matrix(17), 1, W)
            Case "DIN 963 A"
                BlockName = Blocksource & "DIN 963 A.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                   BlockName, Matrix(18), Matrix(17), 1, W)
            Case "DIN 964 A"
                BlockName = Blocksource & "DIN 964 A.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                    BlockName, Matrix(18), Matrix(17), 1, W)
            Case "DIN 965 A"
                BlockName = Blocksource & "DIN 965 A.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                   BlockName, Matrix(18), Matrix(17), 1, W)
                AcDoc.ActiveLayer = Layer_S_HI
                BlockName = Blocksource & "DIN 965 A Gew.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                   BlockName, Matrix(18), Matrix(17), 1, W)

            Case "DIN 966 A"
                BlockName = Blocksource & "DIN 966 A.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                  BlockName, Matrix(18), Matrix(17), 1, W)

                AcDoc.ActiveLayer = Layer_S_HI
                BlockName = Blocksource & "DIN 966 A Gew.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                   BlockName, Matrix(18), Matrix(17), 1, W)

                ' The third DIN 966 A drawing returns to Layer_S_E even when Verd is set.
                AcDoc.ActiveLayer = Layer_S_E
                BlockName = Blocksource & "DIN 966 A Linse.dwg"
                Shw = AcDoc.Blocks.Item(blkRecId.Name).InsertBlock(ObjPunkt, _
                                                                 BlockName, Matrix(18), Matrix(17), 1, W)

        End Select


        ' The axis line runs from 3 before Pt1 to 3 past PtHS. With Matrix(14) = 20 it covers −3
        ' to 23 along W, 26 long. It is not mirrored and is the only line on Layer_S_Ce.
        SollLinieKopfLSVer = AcDoc.Blocks.Item(blkRecId.Name).AddLine(Punkt1, (AcDoc.Utility.PolarPoint(Pt1, W, (Matrix(14) + 3))))
        SollLinieKopfLSVer.Layer = Layer_S_Ce.name
        ' Attribute_Zuweisen receives the filled Schraube together with the block once all
        ' geometry is in place.
        Attribute_Zuweisen(Schraube, blkRecId)

        ' One reference to the new definition is placed in model space and kept in the class field
        ' SchraubeBlock.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Pt, blkRecId.Name, 1, 1, 1, 0)

' Normal runs also fall through to L0 with Err.Number 0 and leave without a message. On error, the
' number and description are shown system-modal and Err is cleared, so the caller sees no
' exception.
L0:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - Senkmetrisch")
                Err.Clear()
        End Select



    End Function
#End Region

End Class
