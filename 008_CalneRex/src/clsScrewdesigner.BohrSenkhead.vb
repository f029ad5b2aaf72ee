' Draws a countersunk drilling screw as a new named block between two given points, then places
' one reference of it in model space. BohrSenkhead reads dimensions from the Matrix row and the
' form's text boxes, and fills an Scdef record for the attributes. It derives stations along
' direction W from the start point and draws lines on both sides of the axis. The lines and their
' layers depend on Verd, a sheet block is added only for DIN 7504 P, and a drill-tip drawing is
' picked by nominal diameter, while any runtime error ends in one message box.
Option Strict Off
Option Explicit On
Imports GcadVbaLib
Partial Public Class clsScrewdesigner
    Inherits UserControl


    ''' <summary>
    ''' Pt1 and Pt2 are the axis end points and W is the axis angle in radians; PolarPoint steps
    ''' every derived point off Pt1 or Pt2, either along W or square to it.
    ''' </summary>
    Public Function BohrSenkhead(ByRef Pt1, ByRef Pt2, ByRef W As Double, ByRef Verd As Boolean, _
                              ByRef Ueberstand As Double, ByRef Matrix) As Object
        Dim i As Short
        Dim blLine1 As GcadLine
        Dim blBlech As GcadBlockReference
        Dim sName As String
        Dim sTxt As String
        Dim Tabelle
        Dim LayerEnd As GcadLayer
        Dim LayerHeadEnd As GcadLayer
        Dim LayerHsKopf As GcadLayer
        Dim ptKopfEnd As Object
        Dim Abst1 As Object, Abst2 As Object, Abst3 As Object
        Dim LayerCenter As GcadLayer
        Dim DWGName As String
        Dim Kante As Short
        Dim Spitze As Short
        Dim SchraubeNameBlock As GcadBlock
        Dim SchraubeHead As GcadBlockReference
        Dim Point1(2) As Double
        Dim Pt(2) As Double, p2(2) As Double, Schaft As Double
        Dim Scdef1 As Scdef
        Dim pt1o As Object, pt2o As Object, pt3o As Object, pt4o As Object, pt5o As Object, pt6o As Object, pt7o As Object, pt8o As Object, pt9o As Object, pt10o As Object, pt11o As Object, _
        pt12o As Object, pt13o As Object, pt14o As Object, pt15o As Object, pt16o As Object, pt17o As Object, pt18o As Object, _
        pt19o As Object, pt20o As Object, pt21o As Object, pt22o As Object, ptCenter As Object
        Dim Line1 As GcadLine, Line2 As GcadLine, Line3 As GcadLine, Line4 As GcadLine, Line5 As GcadLine, Line6 As GcadLine, Line7 As GcadLine, Line8 As GcadLine, Line9 As GcadLine, Line10 As GcadLine
        Dim LayerCenter1

        ' Every failure below, including text conversion, a missing drawing file or the Mid call,
        ' jumps to Fehler, so lines added before the failing step stay in the drawing.
        On Error GoTo Fehler

        ' Outline lines go to E, Line3 and Line4 to HA, head lines to HI only when Verd is True,
        ' and the axis line to Ce.
        LayerEnd = Layer("S", "E", 0)
        LayerHeadEnd = Layer("S", "HI", 0)
        LayerCenter = Layer("S", "C", 0)
        LayerHsKopf = Layer("S", "HA", 0)
        LayerCenter1 = Layer("S", "Ce", 0)

        sTxt = Text_Kopf.Text
        Scdef1.sTxt = sTxt
        Tabelle = Tab_SC.Text

        Scdef1.sBN = CStr(Matrix(2))
        Scdef1.sTab = Tabelle
        Scdef1.sü = Ueberstand



        Scdef1.sD = CStr(Matrix(3))
        Scdef1.sL = Matrix(14)
        Scdef1.sOberf = CStr(Matrix(20))
        Scdef1.SNR = 0

        ' Suchen ob DIN vorhanden '
        Kante = InStr(1, sTxt, "DIN")
        ' Keeps sTxt from the first DIN onward, e.g. a head text ending in DIN 7504 P becomes DIN
        ' 7504 P for the name and the Select Case below; without DIN, InStr returns 0 and Mid
        ' raises an error.
        sTxt = Mid(sTxt, Kante)
        Scdef1.sDIN = sTxt
        ' St is stored as the full word Stahl; any other material code is kept as given.
        If Matrix(19) = "St" Then
            Scdef1.sMat = "Stahl"
        Else
            Scdef1.sMat = Matrix(19)
        End If
        ' Fix(Timer) adds the whole seconds since midnight, so runs with identical screw data in
        ' different seconds get different block names.
        sName = "SC_SC_" & sTxt & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Scdef1.sMat & "_" & Scdef1.sOberf & "_" & Fix(Timer) & "_" & Nummer
        Scdef1.sName = sName


        Pt(1) = Convert.ToDouble(D1.Text)
        Pt(2) = Convert.ToDouble(D2.Text)
        ' Example: Matrix(13) = 4.2 gives Schaft = 2.1 * 0.267949192 ≈ 0.563.
        Schaft = Matrix(13) / 2 * 0.267949192
        ' Die Punkte zuerst einmal Berechnen
        ' Zwischenmasse

        ' ptKopfEnd ist der Startunkt des Bohrers/der Senkung'
        ptKopfEnd = Matrix(14) - Schaft - Matrix(18) - Matrix(235)
        ' Rücken Schraube'
        Abst1 = ptKopfEnd + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2)
        ' SL Vorderseite Kopf '
        Abst2 = Abst1 + 0.267949192 * Matrix(4)
        ' Continuing with Matrix(13) = 4.2 and Matrix(4) = 2, Abst1 adds about 0.295, Abst2 adds
        ' 0.536 more and Abst3 adds 0.147 more, so the stations rise from ptKopfEnd in that order.
        Abst3 = Abst2 + 0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4)

        ' StartKreis'
        For i = 0 To 2
            ' Point1 is both the block base point and the model-space insertion point, so geometry
            ' drawn at drawing coordinates shows up where it was computed.
            Point1(i) = CDbl(Pt1(i))
        Next
        ' pt6o lies Matrix(18) past Pt1 on the axis and is the origin for pt1o to pt4o, ptCenter
        ' and pt7o.
        pt6o = AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
        pt1o = AcDoc.Utility.PolarPoint(pt6o, W, ptKopfEnd)
        pt2o = AcDoc.Utility.PolarPoint(pt6o, W, Abst1)
        pt3o = AcDoc.Utility.PolarPoint(pt6o, W, Abst2)
        pt4o = AcDoc.Utility.PolarPoint(pt6o, W, Abst3)
        'Hier Punkt für Center'
        ptCenter = AcDoc.Utility.PolarPoint(pt6o, W, (Matrix(13) - Matrix(4)) / 2)
        'Punkt Für Hsdb '
        pt7o = AcDoc.Utility.PolarPoint(pt6o, W, Matrix(14) - Matrix(235) - Matrix(18))
        pt5o = Pt2
        ' Points up to pt19o sit on the W + π/2 side at half of Matrix(4) or Matrix(13); those
        ' from pt13o onward mostly sit on the W − π/2 side.
        pt8o = AcDoc.Utility.PolarPoint(pt6o, W + Math.PI / 2, Matrix(4) / 2)
        pt9o = AcDoc.Utility.PolarPoint(pt2o, W + Math.PI / 2, Matrix(4) / 2) 'SL Ecke Kopf von unten
        pt10o = AcDoc.Utility.PolarPoint(pt6o, W + Math.PI / 2, Matrix(13) / 4 + Matrix(4) / 4) ' Mitte der Senkung
        pt11o = AcDoc.Utility.PolarPoint(ptCenter, W + Math.PI / 2, Matrix(13) / 2)
        pt12o = AcDoc.Utility.PolarPoint(pt5o, W + Math.PI / 2, Matrix(13) / 2)
        ' Theoretischer Durchmesser der Schraube '
        pt19o = AcDoc.Utility.PolarPoint(pt1o, W + Math.PI / 2, Matrix(13) / 2)


        ' Gegenseite Kopf
        pt13o = AcDoc.Utility.PolarPoint(pt6o, W - Math.PI / 2, Matrix(4) / 2)
        pt14o = AcDoc.Utility.PolarPoint(pt3o, W - Math.PI / 2, Matrix(4) / 2)
        pt15o = AcDoc.Utility.PolarPoint(ptCenter, W - Math.PI / 2, Matrix(4) / 2)
        pt16o = AcDoc.Utility.PolarPoint(pt5o, W - Math.PI / 2, Matrix(13) / 2)
        pt17o = AcDoc.Utility.PolarPoint(pt3o, W - Math.PI / 2, Matrix(13) / 2)
        pt20o = AcDoc.Utility.PolarPoint(pt4o, W - Math.PI / 2, Matrix(4) / 4 + Matrix(13) / 4)
        pt21o = AcDoc.Utility.PolarPoint(pt5o, W + Math.PI / 2, Matrix(4) / 2)
        pt22o = AcDoc.Utility.PolarPoint(pt5o, W - Math.PI / 2, Matrix(4) / 2)
        ' pt18o lies 3 before Pt1; the axis line drawn from it ends Matrix(14) + 3 past Pt1, so it
        ' overruns the screw by 3 at each end.
        pt18o = AcDoc.Utility.PolarPoint(pt6o, W + Math.PI, Matrix(18) + 3)

        ' Each AddLine below looks this definition up again by name and adds to it, not to model
        ' space.
        SchraubeNameBlock = AcDoc.Blocks.Add(Point1, sName)

        ' Schaft
        Line1 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt19o, pt20o)

        ' Parallele Linien
        Line2 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt17o, pt20o)

        ' Linien Kopf
        Line5 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt12o, pt19o)

        Line7 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt11o, pt12o)

        Line6 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt10o, pt11o)

        ' With Verd False the two head side lines start at pt6o's offsets; with Verd True they
        ' start at Pt2's offsets pt21o and pt22o.
        If Verd = False Then
            Line3 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt8o, pt9o)
            Line4 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt13o, pt14o)
        Else
            Line3 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt21o, pt9o)
            Line4 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt22o, pt14o)
        End If

        Line9 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt16o, pt17o)


        ' Mirroring across the Pt1–Pt2 axis gives the opposite-side copies of Line7 and Line6; the
        ' originals stay, and both sets get layers below.
        Line8 = Line7.Mirror(Pt1, Pt2)
        Line10 = Line6.Mirror(Pt1, Pt2)


        ' Layer Zuweisen'
        Line1.Layer = LayerEnd.Name
        Line2.Layer = LayerEnd.Name
        Line5.Layer = LayerEnd.Name
        Line3.Layer = LayerHsKopf.Name
        Line4.Layer = LayerHsKopf.Name
        Line9.Layer = LayerEnd.Name
        'sählen von hinten ?'
        If Verd = True Then
            Line7.Layer = LayerHeadEnd.Name
            Line6.Layer = LayerHeadEnd.Name
            Line8.Layer = LayerHeadEnd.Name
            Line10.Layer = LayerHeadEnd.Name
        Else
            Line7.Layer = LayerEnd.Name
            Line6.Layer = LayerEnd.Name
            Line8.Layer = LayerEnd.Name
            Line10.Layer = LayerEnd.Name
        End If

        ' DIN Blech'
        Select Case sTxt
            ' Only DIN 7504 P inserts the sheet drawing at pt6o, scaled by Matrix(18) in X and
            ' Matrix(17) in Y and turned by W, after the current layer is set to match Verd.
            Case "DIN 7504 P"
                If Verd = False Then
                    AcDoc.ActiveLayer = LayerEnd

                Else
                    AcDoc.ActiveLayer = LayerHeadEnd

                End If

                DWGName = Blocksource & "Blech DIN 7982.dwg"

                blBlech = AcDoc.Blocks.Item(SchraubeNameBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(pt6o, W, 0), DWGName, CDbl(Matrix(18)), CDbl(Matrix(17)), 1, W)
        End Select

        ' The diameter is compared exactly with the listed sizes to build the tip file name, e.g.
        ' 4.2 gives Bohrspitze 42.dwg; an unlisted size leaves Spitze at 0.
        Select Case Matrix(13)
            Case 2.9
                Spitze = 29
            Case 3.5
                Spitze = 35
            Case 3.9
                Spitze = 39
            Case 4.2
                Spitze = 42
            Case 4.8
                Spitze = 48
            Case 5.5
                Spitze = 55
            Case 6.3
                Spitze = 63
        End Select

        DWGName = Blocksource & "Bohrspitze " & CStr(Spitze) & ".dwg"


        ' Bohrspitze
        AcDoc.ActiveLayer = LayerEnd
        ' The tip goes in unscaled at Matrix(14) − Matrix(235) from Pt1 along W, which is the same
        ' point as pt7o.
        SchraubeHead = AcDoc.Blocks.Item(SchraubeNameBlock.Name).InsertBlock(AcDoc.Utility.PolarPoint(Pt1, W, (Matrix(14) - Matrix(235))), DWGName, 1, 1, 1, W)

        blLine1 = AcDoc.Blocks.Item(SchraubeNameBlock.Name).AddLine(pt18o, AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        blLine1.Layer = LayerCenter1.name

        ' Attributes are assigned to the definition before the model-space reference below is
        ' inserted.
        Attribute_Zuweisen(Scdef1, SchraubeNameBlock)

        ' Rotation is 0 because the geometry already follows W; the new reference is kept in
        ' SchraubeBlock.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Point1, SchraubeNameBlock.Name, 1, 1, 1, 0)

Fehler:
        ' The normal flow also falls into this label, and there Err.Number 0 means success, so the
        ' function exits without a message.
        If Err.Number = 0 Then Exit Function
        MsgBox(CStr(Err.Number) & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - BohrSenkhead")
        ' Clearing the error lets the caller continue as if the call had ended normally.
        Err.Clear()

    End Function
End Class
