' Builds a block definition that draws a facade screw in side view, then inserts it into model
' space at Pt1. Fassadenschraub starts at Pt1 and uses PolarPoint along direction W to derive a
' chain of points from the values in Matrix. It draws one half of the outline and mirrors each
' line about the Pt1–Pt2 axis. The lines go onto layers chosen by Verd and Ueberstand. A Scdef
' record is filled and handed to Attribute_Zuweisen, and any runtime error jumps to L0 for a
' message box.
Imports GcadVbaLib

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Function Fassadenschraub(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object) As Object
        Dim i As Short
        Dim k As Short
        Dim GrundungsLayer, ConstrLayer, Struct, LineLayer As GcadLayer
        Dim DichtBlock As GcadBlockReference
        Dim Pt(), pta(), D() As Double
        Dim LWPlink1, LWPlink2 As Object
        Dim LRPlink1, LRPlink1m, LRPlink2, LRPlink2m, LRPlink3, LRPlink3m As GcadLine
        Dim LRPlink4, LRPlink4m, LRPlink5, LRPlink5m, LRPlink6, LRPlink6m, LRPlink7 As GcadLine
        Dim Pt7a As Object
        Dim Screwdef As Scdef
        Dim LWP1, LWP2, LWP3, LWP4, LWP5, LWP6, LWP7, LWP8, LWP9, LWP10, LWP11, LWP12 As Object
        Dim BN2 As GcadBlock
        Dim BNL As String
        Dim BN As String
        Dim Nut As Boolean
        Dim F1 As String
        Dim verz As Object
        Dim Pt2a As Object = Nothing

        '*** lokale Variablen initialisieren
        ReDim Pt(2)
        ReDim pta(2)
        ReDim D(2)

        '*** Neue Screwdef-Variable erstellen
        Screwdef = Nothing
        ' From here every runtime error jumps to L0, and the function yields Nothing both on
        ' success and after an error.
        On Error GoTo L0
        '*** Schraube im Bauteil-Layer
        ConstrLayer = Layer("S", "E", 0)
        GrundungsLayer = Layer("S", "HI", 0)
        LineLayer = Layer("S", "C", 0)
        Struct = Layer("S", "HA", 0)
        Pt7a = Layer("S", "Ce", 0)

        F1 = Text_Kopf.Text
        ' Only the two sealed-washer descriptions are shortened. Any other text passes through
        ' unchanged and must contain "DIN", or InStr below returns 0, Mid gets a start of 0 and
        ' raises an error that lands at L0.
        Select Case F1
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                F1 = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                F1 = "DIN FaStDi"
        End Select
        verz = Tab_SC.Text

        '*** Klartext-Eigenschaften übergeben

        Screwdef.sBN = Matrix(2)
        Screwdef.sTab = verz
        Screwdef.sü = Ueberstand
        Screwdef.sD = Matrix(3)
        Screwdef.sL = Matrix(14)
        Screwdef.sOberf = Matrix(20)
        Screwdef.SNR = 0
        Screwdef.sTxt = Text_Kopf.Text
        i = InStr(1, F1, "DIN")
        F1 = Mid(F1, i)
        Screwdef.sDIN = F1
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Matrix(11).ToString <> "" Then
                    Screwdef.sMat = "Stahl " & Matrix(11)
                Else
                    Screwdef.sMat = "Stahl"
                End If
            Else
                Screwdef.sMat = "Stahl"
            End If
        Else
            Screwdef.sMat = Matrix(19)
        End If

        ' The name joins the screw data with Fix(Timer), whole seconds since midnight, and Nummer,
        ' so two equal screws get distinct block names when either of those differs.
        BNL = "SC_SC_" & F1 & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Screwdef.sMat & "_" & Screwdef.sOberf & "_" & Fix(Timer) & "_" & Nummer

        Screwdef.sName = BNL
        '*** Dichtscheibe fehlt?
        Nut = True
        Select Case F1
            Case "DIN FaSpDi"
                Nut = False
        End Select
        D(1) = System.Convert.ToDouble(D1.Text)
        D(2) = System.Convert.ToDouble(D2.Text)

        ' LWP1 lies D1 + D2 behind Pt1, against W. The shaft then runs Matrix(14) forward from
        ' LWP1 to LWP2, so Pt1 sits D1 + D2 along the shaft.
        LWP1 = Common.AcDoc.Utility.PolarPoint(Pt1, W - 3.141592653589793, D(1) + D(2))
        LWP2 = Common.AcDoc.Utility.PolarPoint(LWP1, W, Matrix(14))

        LWP4 = Pt2
        LWP3 = Common.AcDoc.Utility.PolarPoint(LWP1, W + 1.5707963267948966, Matrix(4) / 2)
        LWP7 = Common.AcDoc.Utility.PolarPoint(Pt1, W + 1.5707963267948966, Matrix(4) / 2)
        LWP6 = Common.AcDoc.Utility.PolarPoint(LWP4, W + 1.5707963267948966, Matrix(4) / 2)
        LWP11 = Common.AcDoc.Utility.PolarPoint(LWP1, W, Matrix(14) - Matrix(49))
        If Nut = False Then
            ' For DIN FaSpDi the outer shaft line stops short of LWP2 by
            ' Matrix(49)/Matrix(3)*Matrix(4). For example 50, 6, 6 and 4 give 50 - 4 = 46 from
            ' LWP1.
            LWP5 = Common.AcDoc.Utility.PolarPoint(LWP1, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))
        Else
            LWP5 = LWP2
        End If
        ' Points offset by Matrix(4)/2 or Matrix(3)/2 at W + 90° form one half of the outline.
        ' Each line built from them is mirrored later for the other half.
        LWP8 = Common.AcDoc.Utility.PolarPoint(LWP5, W + 1.5707963267948966, Matrix(4) / 2)
        LWP9 = Common.AcDoc.Utility.PolarPoint(LWP1, W + 1.5707963267948966, Matrix(3) / 2)
        LWP12 = Common.AcDoc.Utility.PolarPoint(Pt1, W + 1.5707963267948966, Matrix(3) / 2)
        LWPlink2 = Common.AcDoc.Utility.PolarPoint(LWP4, W + 1.5707963267948966, Matrix(3) / 2)
        LWPlink1 = Common.AcDoc.Utility.PolarPoint(LWP11, W + 1.5707963267948966, Matrix(3) / 2)

        ' Only X coordinates are compared. When LWPlink1 lies further left, LWPlink2 takes its
        ' value and the line drawn between the two has zero length. The same holds for LWP6, LWP8
        ' and the concealed side line.
        If LWPlink1(0) < LWPlink2(0) Then
            LWPlink2 = LWPlink1
        End If
        If LWP5(0) < LWP4(0) Then
            LWP6 = LWP8
        End If
        ' Pt1 is copied into a Double array that serves as both block base point and insertion
        ' point. The geometry, drawn at drawing coordinates, therefore lands in place with scale 1
        ' and rotation 0.
        For k = 0 To 2
            Pt(k) = Pt1(k)
        Next
        ' LWP10 lies Matrix(18) + 3 behind LWP1. Together with a point Matrix(14) + 3 ahead of
        ' LWP1 it spans the centreline drawn on the Pt7a layer.
        LWP10 = Common.AcDoc.Utility.PolarPoint(LWP1, W + 3.141592653589793, Matrix(18) + 3)

        '*** Block erstellen
        BN2 = Common.AcDoc.Blocks.Add(Pt, BNL)


        '*** Schaft bis an Anfang
        LRPlink1 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP2, LWP8)
        ' Mirror adds a separate copy about the Pt1–Pt2 axis, so each original and its copy both
        ' need their layer set.
        LRPlink1m = LRPlink1.Mirror(Pt1, Pt2)
        LRPlink2 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP8, LWPlink1)
        LRPlink2m = LRPlink2.Mirror(Pt1, Pt2)
        LRPlink3 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWPlink2, LWPlink1)
        LRPlink3m = LRPlink3.Mirror(Pt1, Pt2)

        '*** Schaft bis an Anfang
        If Not Verd Then
            LRPlink4 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP7, LWP8)
            LRPlink4m = LRPlink4.Mirror(Pt1, Pt2)
        Else
            LRPlink4 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP6, LWP8)
            LRPlink4m = LRPlink4.Mirror(Pt1, Pt2)
        End If
        LRPlink4.Layer = Struct.Name
        LRPlink4m.Layer = Struct.Name

        '*** Schaft oberen Mitte
        LRPlink5 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP12, LWPlink2)
        LRPlink5m = LRPlink5.Mirror(Pt1, Pt2)
        LRPlink6 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP9, LWP12)
        LRPlink6.Layer = GrundungsLayer.Name
        LRPlink6m = LRPlink6.Mirror(Pt1, Pt2)
        LRPlink6m.Layer = GrundungsLayer.Name


        If Verd Then
            LRPlink5.Layer = GrundungsLayer.Name
            LRPlink5m.Layer = GrundungsLayer.Name
        Else
            LRPlink5.Layer = ConstrLayer.Name
            LRPlink5m.Layer = ConstrLayer.Name
        End If
        ' A concealed screw is hidden to its tip when it ends inside the parts (negative overhang).
        If Ueberstand < 0 Then
            ' Only a concealed screw with negative overhang puts the tip lines on GrundungsLayer.
            ' Every other combination keeps them on ConstrLayer.
            If Verd Then
                LRPlink1.Layer = GrundungsLayer.Name
                LRPlink1m.Layer = GrundungsLayer.Name
                LRPlink2.Layer = GrundungsLayer.Name
                LRPlink2m.Layer = GrundungsLayer.Name
                LRPlink3.Layer = GrundungsLayer.Name
                LRPlink3m.Layer = GrundungsLayer.Name
            Else
                LRPlink1.Layer = ConstrLayer.Name
                LRPlink1m.Layer = ConstrLayer.Name
                LRPlink2.Layer = ConstrLayer.Name
                LRPlink2m.Layer = ConstrLayer.Name
                LRPlink3.Layer = ConstrLayer.Name
                LRPlink3m.Layer = ConstrLayer.Name
            End If
        Else
            LRPlink1.Layer = ConstrLayer.Name
            LRPlink1m.Layer = ConstrLayer.Name
            LRPlink2.Layer = ConstrLayer.Name
            LRPlink2m.Layer = ConstrLayer.Name
            LRPlink3.Layer = ConstrLayer.Name
            LRPlink3m.Layer = ConstrLayer.Name
        End If

        '*** Dichtpelz
        Select Case F1
            Case "DIN FaSpDi", "DIN FaStDi"
                ' The washer block is inserted at LWP1, rotated by W, with Matrix(18) and
                ' Matrix(10) as X and Y scale. The active layer is set to ConstrLayer first.
                Common.AcDoc.ActiveLayer = ConstrLayer
                '*** Insert2
                BN = Blocksource & "Fassade Dicht.dwg"
                DichtBlock = Common.AcDoc.Blocks.Item(BN2.Name).InsertBlock(LWP1, BN, Matrix(18), Matrix(10), 1, W)
        End Select

        LRPlink7 = Common.AcDoc.Blocks.Item(BN2.Name).AddLine(LWP10, Common.AcDoc.Utility.PolarPoint(LWP1, W, Matrix(14) + 3))
        LRPlink7.Layer = Pt7a.name

        '*** Attributes zuweisen
        Attribute_Zuweisen(Screwdef, BN2)

        ' The placed block reference is kept in SchraubeBlock; it is not returned.
        SchraubeBlock = Common.AcDoc.ModelSpace.InsertBlock(Pt, BN2.Name, 1, 1, 1, 0)

L0:
        ' Success also falls through to L0, and Err.Number 0 tells it apart from a real error. A
        ' real error is shown with its number and text, then cleared.
        Dim ErrNr As Integer = Err.Number
        If ErrNr = 0 Then
            Return Nothing
        End If
        MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - Fassadenschraub")
        Err.Clear()
    End Function

End Class
