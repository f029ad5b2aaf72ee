' Draws a flathead sheet-metal or facade screw as a block. Blechschraub_Flathead reads the head
' text, table name and two offsets from form controls. It copies dimensions from the Matrix array
' into a Scdef record and builds a uniquely named block definition. The shank outline is computed
' with PolarPoint along angle W and mirrored about the axis Pt1–Pt2. A head drawing chosen by the
' DIN designation, a centre line and attributes are added, and the block is inserted into model
' space at Pt1 and kept in SchraubeBlock.
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    'Spezifische Eigenschaften anderer Routen
#Region "Spezifische Eigenschaften anderer Routen"

#End Region
#Region "Flathead screws"
    ''' <summary>
    ''' Pt1 and Pt2 fix the screw axis, W is its angle in radians, Verd selects the concealed
    ''' drawing and Matrix is the indexed table row supplying every dimension. Ueberstand is only
    ''' recorded in the record. No return value is assigned, so the result reaches callers through
    ''' SchraubeBlock.
    ''' </summary>
    Public Function Blechschraub_Flathead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)

        Dim I As Short
        Dim LineLeft, BaseLine As GcadVbaLib.GcadLine
        Dim HilfStartPt, otmp, Ptmp5, Ptmp1, Ptmp2, Ptmp51, Ptmp11, Ptmp21, Ptmp52, Ptmp12, Ptmp22, Ptmp13, Ptmp53, Ptmp23 As Object
        Dim tmp(2) As Double
        Dim D(2) As Double
        Dim SchraubeRefBlockReference As GcadVbaLib.GcadBlockReference

        On Error GoTo Fehler
        Dim Linienlayer As GcadVbaLib.GcadLayer = Layer("S", "E", 0)
        Dim HilfsLinienlayer As GcadVbaLib.GcadLayer = Layer("S", "HI", 0)
        Dim Centerlinienlayer As GcadVbaLib.GcadLayer = Layer("S", "C", 0)
        Dim HatchLayer As GcadVbaLib.GcadLayer = Layer("S", "HA", 0)
        Dim CenterLinieLayer As Object = Layer("S", "Ce", 0)
        Dim Centerline, HilfPt, Kreis1 As GcadVbaLib.GcadLine
        'Variablen
        Dim Schrauben_Bezeichnung, Blocksource_DIN As String
        Dim Blockname As String
        Dim Tabellenwert As Object
        Dim Blechschraubdickenvariation As Boolean
        Dim HatchYN As Object
        Dim Item_Nr As GcadVbaLib.GcadBlock

        Dim Schraubenwert As New Scdef

        ' The two facade descriptions are shortened to "DIN FaSp" and "DIN FaSt" so the DIN
        ' extraction and head selection below recognise them; the full text is already kept in
        ' sTxt.
        Schrauben_Bezeichnung = Text_Kopf.Text
        Schraubenwert.sTxt = Schrauben_Bezeichnung
        Select Case Schrauben_Bezeichnung
            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                Schrauben_Bezeichnung = "DIN FaSp"

            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                Schrauben_Bezeichnung = "DIN FaSt"

        End Select


        Tabellenwert = Tab_SC.Text
        Schraubenwert.sBN = Matrix(2)
        Schraubenwert.sTab = Tabellenwert
        Schraubenwert.sü = Ueberstand
        Schraubenwert.sD = Matrix(3)
        Schraubenwert.sL = Matrix(CInt(14))

        Schraubenwert.sOberf = Matrix(20)
        Schraubenwert.SNR = 0
        I = InStr(1, Schrauben_Bezeichnung, "DIN", CompareMethod.Binary)
        Schrauben_Bezeichnung = Mid$(Schrauben_Bezeichnung, I)
        Schraubenwert.sDIN = Schrauben_Bezeichnung

        ' Steel code "St" becomes "Stahl" followed by the text of Matrix(11) when that is present
        ' and non-empty, otherwise plain "Stahl"; any other code is used as the material name
        ' unchanged.
        If Matrix(19) = "St" Then
            If IsNothing(Matrix(11)) = False Then
                If Matrix(11).ToString <> "" Then
                    Schraubenwert.sMat = "Stahl " & Matrix(11)
                Else
                    Schraubenwert.sMat = "Stahl"
                End If
            Else
                Schraubenwert.sMat = "Stahl"
            End If
        Else

            Schraubenwert.sMat = Matrix(19)

        End If

        ' Fix(Timer) adds the whole seconds since midnight, and Nummer is appended, so blocks for
        ' the same screw made at different seconds or with a different Nummer get distinct names.
        Blockname = "SC_SC_" & Schrauben_Bezeichnung & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Schraubenwert.sMat & "_" & Schraubenwert.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer
        Schraubenwert.sName = Blockname


        ' When this is False the shank outline ends short of the full length (see Ptmp5); the C
        ' types and DIN FaSp switch it off.
        Blechschraubdickenvariation = True

        Select Case Schrauben_Bezeichnung
            Case "DIN 7971 C", "DIN 7981 C", "DIN 7976 C", "DIN FaSp"
                Blechschraubdickenvariation = False
        End Select

        D(1) = Convert.ToDouble(D1.Text)
        D(2) = Convert.ToDouble(D2.Text)

        ' Ptmp1 is the head position, lying D1+D2 behind Pt1 against W, e.g. Pt1 (100,0), W 0, D1
        ' 2, D2 3 gives (95,0). Text in D1 or D2 that is not a number raises an error handled by
        ' Fehler.
        Ptmp1 = AcDoc.Utility.PolarPoint(Pt1, W - Math.PI, D(1) + D(2))
        Ptmp11 = AcDoc.Utility.PolarPoint(Ptmp1, W, Matrix(14))
        HilfStartPt = Pt2
        Ptmp12 = AcDoc.Utility.PolarPoint(Ptmp1, W + Math.PI / 2, Matrix(4) / 2)
        Ptmp52 = AcDoc.Utility.PolarPoint(Pt1, W + Math.PI / 2, Matrix(4) / 2)
        Ptmp21 = AcDoc.Utility.PolarPoint(HilfStartPt, W + Math.PI / 2, Matrix(4) / 2)

        ' Ptmp2 lies Matrix(49) short of the shank end Ptmp11, e.g. with Matrix(14) 20 and
        ' Matrix(49) 3 it is 17 from Ptmp1.
        Ptmp2 = AcDoc.Utility.PolarPoint(Ptmp1, W, Matrix(14) - Matrix(49))

        If Blechschraubdickenvariation = False Then
            ' The end is pulled back by Matrix(49) scaled by Matrix(4)/Matrix(3), e.g. 20 −
            ' (3/6)·4 = 18 from Ptmp1.
            Ptmp5 = AcDoc.Utility.PolarPoint(Ptmp1, W, Matrix(14) - ((Matrix(49) / Matrix(3)) * Matrix(4)))
        Else
            Ptmp5 = Ptmp11
        End If

        ' Offsets at W + π/2 by half of Matrix(4) or Matrix(3) place points on one side of the
        ' axis only; the other side is produced by mirroring.
        Ptmp51 = AcDoc.Utility.PolarPoint(Ptmp5, W + Math.PI / 2, Matrix(4) / 2)
        Ptmp13 = AcDoc.Utility.PolarPoint(Ptmp1, W + Math.PI / 2, Matrix(3) / 2)
        Ptmp53 = AcDoc.Utility.PolarPoint(Pt1, W + Math.PI / 2, Matrix(3) / 2)
        Ptmp23 = AcDoc.Utility.PolarPoint(HilfStartPt, W + Math.PI / 2, Matrix(3) / 2)
        Ptmp22 = AcDoc.Utility.PolarPoint(Ptmp2, W + Math.PI / 2, Matrix(3) / 2)

        ' Pt1 is copied into a Double array to serve as block origin; inserting the block at that
        ' same point with unit scale and zero rotation keeps every computed coordinate where it
        ' was calculated.
        For I = 0 To 2 : tmp(I) = Pt1(I) : Next
        ' otmp lies Matrix(18)+3 behind Ptmp1 and becomes the rear end of the centre line.
        otmp = AcDoc.Utility.PolarPoint(Ptmp1, W + Math.PI, Matrix(18) + 3)

        Item_Nr = AcDoc.Blocks.Add(tmp, Blockname)

        'Schaft
        LineLeft = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp11, Ptmp51)
        ' Each outline line is drawn on one side and Mirror about Pt1–Pt2 creates its counterpart,
        ' which keeps both halves symmetric about the axis.
        BaseLine = CType(LineLeft.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)
        Dim LineUp = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp51, Ptmp22)
        Dim LineDown = CType(LineUp.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)
        Dim LineRight = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp23, Ptmp22)
        Dim LineRightVis = CType(LineRight.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)

        ' In the concealed drawing the hatch boundary line starts at Ptmp21, offset from Pt2,
        ' instead of Ptmp52, offset from Pt1.
        If Verd = False Then
            HilfPt = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp52, Ptmp51)
            Kreis1 = CType(HilfPt.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)
        Else
            HilfPt = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp21, Ptmp51)
            Kreis1 = CType(HilfPt.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)
        End If

        'Schaftschraffur
        HilfPt.Layer = HatchLayer.Name
        Kreis1.Layer = HatchLayer.Name

        Dim LineMid = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp53, Ptmp23)
        Dim LineMidVis = CType(LineMid.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)

        ' The lines from Ptmp13 to Ptmp53 and their mirror images always go to the auxiliary
        ' layer, whatever Verd is.
        Dim LineG1 = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(Ptmp13, Ptmp53)
        LineG1.Layer = HilfsLinienlayer.Name
        Dim LineG2 = CType(LineG1.Mirror(Pt1, Pt2), GcadVbaLib.GcadLine)
        LineG2.Layer = HilfsLinienlayer.Name

        ' For a concealed screw the outline between Pt1 and Pt2 is drawn on the auxiliary layer,
        ' otherwise on the visible line layer.
        If Verd = True Then
            LineMid.Layer = HilfsLinienlayer.Name
            LineMidVis.Layer = HilfsLinienlayer.Name
        Else
            LineMid.Layer = Linienlayer.Name
            LineMidVis.Layer = Linienlayer.Name
        End If

        'Schaftlayer
        ' A concealed screw's shank is hidden, as in the other ports' copies of this routine.
        If Verd OrElse HatchYN < 0 Then
            If Verd = True Then
                LineLeft.Layer = HilfsLinienlayer.Name
                BaseLine.Layer = HilfsLinienlayer.Name
                LineUp.Layer = HilfsLinienlayer.Name
                LineDown.Layer = HilfsLinienlayer.Name
                LineRight.Layer = HilfsLinienlayer.Name
                LineRightVis.Layer = HilfsLinienlayer.Name
            Else
                LineLeft.Layer = Linienlayer.Name
                BaseLine.Layer = Linienlayer.Name
                LineUp.Layer = Linienlayer.Name
                LineDown.Layer = Linienlayer.Name
                LineRight.Layer = Linienlayer.Name
                LineRightVis.Layer = Linienlayer.Name
            End If
        Else
            LineLeft.Layer = Linienlayer.Name
            BaseLine.Layer = Linienlayer.Name
            LineUp.Layer = Linienlayer.Name
            LineDown.Layer = Linienlayer.Name
            LineRight.Layer = Linienlayer.Name
            LineRightVis.Layer = Linienlayer.Name
        End If

        ' The head drawing is picked by the extracted designation and inserted at Ptmp1, rotated
        ' by W, with X scale Matrix(18) and Y scale Matrix(17), or Matrix(10) for DIN 7976 C and
        ' facade screws. A designation matching no case inserts no head and raises no error.
        Select Case Schrauben_Bezeichnung
            Case "DIN 7971 C", "DIN 7971 F"
                AcDoc.ActiveLayer = Linienlayer
                Blocksource_DIN = Blocksource & "Blech DIN 7971.dwg"
                SchraubeRefBlockReference = AcDoc.Blocks.Item(Item_Nr.Name).InsertBlock(Ptmp1, Blocksource_DIN, Matrix(18), Matrix(17), 1.0, W)

            Case "DIN 7981 C", "DIN 7981 F"
                AcDoc.ActiveLayer = Linienlayer
                Blocksource_DIN = Blocksource & "Blech DIN 7981.dwg"
                SchraubeRefBlockReference = AcDoc.Blocks.Item(Item_Nr.Name).InsertBlock(Ptmp1, Blocksource_DIN, Matrix(18), Matrix(17), 1.0, W)

            Case "DIN 7976 C"
                AcDoc.ActiveLayer = Linienlayer
                Blocksource_DIN = Blocksource & "Blech DIN 7976.dwg"
                SchraubeRefBlockReference = AcDoc.Blocks.Item(Item_Nr.Name).InsertBlock(Ptmp1, Blocksource_DIN, Matrix(18), Matrix(10), 1.0, W)

            Case "DIN FaSp", "DIN FaSt"
                AcDoc.ActiveLayer = Linienlayer
                Blocksource_DIN = Blocksource & "Fassade.dwg"
                SchraubeRefBlockReference = AcDoc.Blocks.Item(Item_Nr.Name).InsertBlock(Ptmp1, Blocksource_DIN, Matrix(18), Matrix(10), 1.0, W)

        End Select

        ' The centre line reaches 3 units past the shank end, e.g. with Matrix(18) 8 and
        ' Matrix(14) 20 it runs from 11 behind to 23 ahead of Ptmp1.
        Centerline = AcDoc.Blocks.Item(Item_Nr.Name).AddLine(otmp, AcDoc.Utility.PolarPoint(Ptmp1, W, Matrix(14) + 3))
        Centerline.Layer = CenterLinieLayer.name
        ' Attribute_Zuweisen receives the filled record and the block definition before that
        ' definition is inserted into model space.
        Attribute_Zuweisen(Schraubenwert, Item_Nr)

        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(tmp, Item_Nr.Name, 1, 1, 1, 0)

        Exit Function
Fehler:
        ' Any runtime error shows its number, description and the routine name, then Err.Clear
        ' resets the error state. Entities already added to the block definition stay in it, and
        ' nothing is inserted into model space.
        MsgBox(CStr(Err.Number) + Space(1) + Err.Description, MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, txScrewdesigner + " -Blechschraub_Flathead")
        Err.Clear()
    End Function
#End Region
End Class
