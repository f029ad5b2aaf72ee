' Builds a side-view block of a flat-head drill screw and places it in model space. BohrFlathead
' reads dimensions from the Matrix array and from the D1 and D2 text boxes. It derives stations
' along angle W, draws outline and core lines into a new block definition, then inserts a head
' block chosen by the DIN text and a drill-tip block chosen by the nominal diameter. A Scdef
' record filled along the way is attached through Attribute_Zuweisen before the reference goes
' into SchraubeBlock.
Imports System.Math
Imports TormeRen.clsScrewdesigner
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Geometry
Imports Teigha.Colors
Imports BricscadGi
Imports Bricscad.LayerManager
Imports Common.AcDoc
Imports Teigha
Imports Teigha.Runtime
Imports TELVOVAN.BaseCommon
Imports Teigha.DatabaseServices
Imports Common

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "BohrFlathead"
    ''' <summary>
    ''' Pt1 and Pt2 span the screw axis and W is its direction angle. Because text is ByRef, the
    ''' caller's string is cut down to its "DIN" part. The function returns Nothing on success and
    ''' after a handled error alike.
    ''' </summary>
    Function BohrFlathead(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef text As String, ByRef Matrix As Object)
        Dim oLayerS As BricscadDb.AcadLayer
        Dim oLayerE As BricscadDb.AcadLayer
        Dim oLayer2 As BricscadDb.AcadLayer
        Dim oLayerH As BricscadDb.AcadLayer
        Dim oLayer4 As Object

        Dim pw2 As Double
        Dim oBlockRef As BricscadDb.AcadBlockReference
        Dim zeh As Short
        Dim OSpace As BricscadDb.AcadBlock
        Dim BName As String
        Dim Blockname As String
        Dim FBoPt1 As Object
        Dim BlockRef As BricscadDb.AcadBlockReference
        Dim i As Short
        Dim Da(2), D(2) As Double
        Dim BasisPt As Object
        Dim NagelKopf As Object
        Dim Kegel1 As Object
        Dim Kegel2 As Object
        Dim Kegel3 As Object
        Dim PtHL As Object
        Dim PtHR As Object
        Dim Pt0 As Object
        Dim PtH As Object
        Dim PtKopf As Object
        Dim Line1 As BricscadDb.AcadLine
        Dim Line2 As BricscadDb.AcadLine
        Dim Line3 As BricscadDb.AcadLine
        Dim Line4 As BricscadDb.AcadLine
        Dim Line5 As BricscadDb.AcadLine
        Dim Line6 As BricscadDb.AcadLine
        Dim Line7 As BricscadDb.AcadLine
        Dim Line8 As BricscadDb.AcadLine
        Dim Line9 As BricscadDb.AcadLine
        Dim Line10 As BricscadDb.AcadLine
        Dim Line11 As BricscadDb.AcadLine
        Dim Pt1a As Object
        Dim Pt1b As Object
        Dim Pt1c As Object
        Dim Pt1d As Object
        Dim Pt1e As Object
        Dim Pt1f As Object
        Dim Pt1g As Object
        Dim Pt1h As Object
        Dim Pt1i As Object
        Dim Pt2a As Object
        Dim Pt2b As Object
        Dim Pt2c As Object
        Dim NagelT As Object
        Dim texth As Object
        Dim sScdef As Scdef = New Scdef
        Dim Kontr As Object

        Dim Bohrspitze As Object = Nothing

        On Error GoTo ErrorHandler

        ' All five layers are fetched before any drawing, so every line and insertion below can be
        ' assigned at once.
        oLayerS = Layer("S", "E", 0)
        oLayerE = Layer("S", "HI", 0)
        oLayer2 = Layer("S", "C", 0)
        oLayerH = Layer("S", "HA", 0)
        oLayer4 = Layer("S", "Ce", 0)

        sScdef.sTxt = text
        Kontr = Tab_SC.Text
        sScdef.sBN = Matrix(2)
        sScdef.sTab = Kontr
        sScdef.sü = Ueberstand
        sScdef.sD = Matrix(3)
        sScdef.sL = Matrix(14)
        sScdef.sOberf = Matrix(20)

        sScdef.SNR = 0
        ' For "Bohrschraube DIN 7504 K", InStr gives 14 and Mid keeps "DIN 7504 K". Without "DIN",
        ' InStr gives 0, Mid raises an error and control jumps to ErrorHandler before any block
        ' exists.
        zeh = InStr(1, text, "DIN")
        text = Mid(text, zeh)
        sScdef.sDIN = text

        ' Only "St" is expanded; any other material string passes unchanged into both the record
        ' and the block name.
        If Matrix(19) = "St" Then
            sScdef.sMat = "Stahl"
        Else
            sScdef.sMat = Matrix(19)
        End If

        ' Fix(Timer) adds whole seconds since midnight. For example, text "DIN 7504 K",
        ' Matrix(3)=4.2, Matrix(14)=19, "Stahl", "blank" and Timer 45000.7 give "SC_SC_DIN 7504
        ' K_4.2_19_Stahl_blank_45000_" followed by Nummer.
        BName = "SC_SC_" & text & "_" & Matrix(3) & "_" & Matrix(14) & "_" & sScdef.sMat & "_" & sScdef.sOberf & "_" & Fix(Timer) & "_" & Nummer 'Matrix(19) = Stahl/Messing/VA usw. ; Matrix(20) = Oberfläche: "blank", galvl, usw.
        sScdef.sName = BName

        Da(1) = Convert.ToDouble(D1.Text)
        Da(2) = Convert.ToDouble(D2.Text)
        ' With Matrix(13)=6.3, pw2 = 3.15 * 0.267949192 ≈ 0.844. NagelKopf then becomes Matrix(14)
        ' minus that and minus Matrix(235), e.g. 19 - 0.844 - 3 ≈ 15.156.
        pw2 = (Matrix(13) / 2) * 0.267949192
        NagelKopf = Matrix(14) - pw2 - Matrix(235)
        ' Each Kegel station adds the factor times a radial change, so the stations grow along the
        ' axis. With 6.3 and Matrix(4)=4.2 the steps are about 0.281, 1.125 and 0.141.
        Kegel1 = NagelKopf + 0.267949192 * (Matrix(13) / 2 - Matrix(4) / 2)
        Kegel2 = Kegel1 + 0.267949192 * Matrix(4)
        Kegel3 = Kegel2 + 0.267949192 * (Matrix(13) / 4 - Matrix(4) / 4)

        ' D is a Double copy of Pt1 that serves as both the block base point and the later
        ' insertion point.
        For i = 0 To 2
            D(i) = Pt1(i)
        Next

        ' PtH lies D1+D2 behind Pt1 (W - PI is the reverse direction), and every station is
        ' measured forward from it.
        PtH = AcDoc.Utility.PolarPoint(Pt1, W - PI, Da(1) + Da(2))
        texth = AcDoc.Utility.PolarPoint(PtH, W, NagelKopf)
        Pt2a = AcDoc.Utility.PolarPoint(PtH, W, Kegel1)
        Pt2b = AcDoc.Utility.PolarPoint(PtH, W, Kegel2)
        Pt2c = AcDoc.Utility.PolarPoint(PtH, W, Kegel3)
        FBoPt1 = AcDoc.Utility.PolarPoint(PtH, W, Matrix(14) - Matrix(235))
        BasisPt = Pt2

        ' W + PI/2 and W - PI/2 offset to the two sides of the axis, by the Matrix(4) half width
        ' or the Matrix(13) half width.
        Pt1a = AcDoc.Utility.PolarPoint(PtH, W + PI / 2, Matrix(4) / 2)
        Pt1b = AcDoc.Utility.PolarPoint(PtH, W - PI / 2, Matrix(4) / 2)
        PtHL = AcDoc.Utility.PolarPoint(BasisPt, W + PI / 2, Matrix(4) / 2) 'Halbnageldurchmesser HI
        Pt1c = AcDoc.Utility.PolarPoint(Pt2a, W + PI / 2, Matrix(4) / 2)
        NagelT = AcDoc.Utility.PolarPoint(PtH, W + PI / 2, Matrix(13) / 2)
        Pt0 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(13) / 2)
        Pt1d = AcDoc.Utility.PolarPoint(BasisPt, W + PI / 2, Matrix(13) / 2)
        Pt1f = AcDoc.Utility.PolarPoint(texth, W + PI / 2, Matrix(13) / 2)
        PtHR = AcDoc.Utility.PolarPoint(BasisPt, W - PI / 2, Matrix(4) / 2)
        Pt1i = AcDoc.Utility.PolarPoint(Pt2b, W - PI / 2, Matrix(4) / 2)
        Pt1e = AcDoc.Utility.PolarPoint(BasisPt, W - PI / 2, Matrix(13) / 2)
        Pt1g = AcDoc.Utility.PolarPoint(Pt2b, W - PI / 2, Matrix(13) / 2)
        ' The offset (Matrix(4) + Matrix(13)) / 4 lies midway between the two half widths, e.g.
        ' (4.2 + 6.3) / 4 = 2.625.
        Pt1h = AcDoc.Utility.PolarPoint(Pt2c, W - PI / 2, Matrix(4) / 4 + Matrix(13) / 4)
        ' PtKopf sits Matrix(18)+3 behind PtH, so the centre line reaches 3 units past the head
        ' scale length.
        PtKopf = AcDoc.Utility.PolarPoint(PtH, W + PI, Matrix(18) + 3)

        ' The block is defined with base D and later inserted at D with scale 1 and rotation 0, so
        ' the computed coordinates appear unchanged in model space.
        OSpace = Blocks.Add(D, BName)
        Line1 = Blocks.Item(OSpace.Name).AddLine(Pt1f, Pt1h)
        Line2 = Blocks.Item(OSpace.Name).AddLine(Pt1g, Pt1h)
        Line3 = Blocks.Item(OSpace.Name).AddLine(Pt1d, Pt1f)
        Line4 = Blocks.Item(OSpace.Name).AddLine(Pt0, Pt1d)
        Line5 = Blocks.Item(OSpace.Name).AddLine(NagelT, Pt0)
        ' Without Verd, the core lines start at PtH; with Verd, they start at Pt2.
        If Verd = False Then
            Line6 = Blocks.Item(OSpace.Name).AddLine(Pt1a, Pt1c) 'Kern Mitte liegend
            Line7 = Blocks.Item(OSpace.Name).AddLine(Pt1b, Pt1i)
        Else
            Line6 = Blocks.Item(OSpace.Name).AddLine(PtHL, Pt1c) 'Kern Mitte stehend
            Line7 = Blocks.Item(OSpace.Name).AddLine(PtHR, Pt1i)
        End If
        Line8 = Blocks.Item(OSpace.Name).AddLine(Pt1e, Pt1g)
        ' Mirroring about the Pt1–Pt2 axis must follow the creation of Line4 and Line5. The copies
        ' get their own layers set below.
        Line9 = Line4.Mirror(Pt1, Pt2) 'Linie kopie wird zurückgegeben
        Line10 = Line5.Mirror(Pt1, Pt2) 'Linie kopie wird zurückgegeben

        Line1.Layer = oLayerS.Name
        Line2.Layer = oLayerS.Name
        Line3.Layer = oLayerS.Name
        Line5.Layer = oLayerE.Name
        Line6.Layer = oLayerH.Name
        Line7.Layer = oLayerH.Name
        Line8.Layer = oLayerS.Name
        Line10.Layer = oLayerE.Name
        ' Verd also moves the outer lines Line4 and Line9 from the "E" layer to the "HI" layer.
        If Verd = True Then
            Line4.Layer = oLayerE.Name
            Line9.Layer = oLayerE.Name
        Else
            Line4.Layer = oLayerS.Name
            Line9.Layer = oLayerS.Name
        End If
        ' The match uses the trimmed text, and any other value inserts no head block. Distance 0
        ' places the head at PtH, rotated by W.
        Select Case text
            Case ("DIN 7504 N")
                AcDoc.ActiveLayer = oLayerS
                Blockname = Blocksource & "Blech DIN 7981.dwg"
                BlockRef = Blocks.Item(OSpace.Name).InsertBlock(AcDoc.Utility.PolarPoint(PtH, W, 0), Blockname, Matrix(18), Matrix(17), 1, W)
            Case ("DIN 7504 K")
                AcDoc.ActiveLayer = oLayerS
                Blockname = Blocksource & "Blech DIN 6928.dwg"
                BlockRef = Blocks.Item(OSpace.Name).InsertBlock(AcDoc.Utility.PolarPoint(PtH, W, 0), Blockname, Matrix(18), Matrix(10), 1, W)
            Case ("DIN FaBo")
                AcDoc.ActiveLayer = oLayerS
                Blockname = Blocksource & "Fassade Bohr.dwg"
                BlockRef = Blocks.Item(OSpace.Name).InsertBlock(AcDoc.Utility.PolarPoint(PtH, W, 0), Blockname, Matrix(18), Matrix(10), 1, W)
            Case ("DIN FaBoDi")
                AcDoc.ActiveLayer = oLayerS
                ' Only an exact 6.3 selects the big sealing head; every other diameter gets the
                ' small one.
                If Matrix(13) = 6.3 Then
                    Blockname = Blocksource & "Fassade Bohr Dicht big.dwg"
                Else
                    Blockname = Blocksource & "Fassade Bohr Dicht small.dwg"
                End If
                BlockRef = Blocks.Item(OSpace.Name).InsertBlock(AcDoc.Utility.PolarPoint(PtH, W, 0), Blockname, 1, 1, 1, W)
        End Select


        ' The tip number is the diameter times ten, except that 5.6 reuses 55. An unlisted
        ' diameter leaves Bohrspitze as Nothing, and the file name becomes "Bohrspitze .dwg".
        Select Case Matrix(13)
            Case 2.9
                Bohrspitze = 29
            Case 3.5
                Bohrspitze = 35
            Case 3.9
                Bohrspitze = 39
            Case 4.2
                Bohrspitze = 42
            Case 4.8
                Bohrspitze = 48
            Case 5.5
                Bohrspitze = 55
            Case 5.6
                Bohrspitze = 55
            Case 6.3
                Bohrspitze = 63
        End Select

        Blockname = Blocksource & "Bohrspitze " & Bohrspitze & ".dwg"

        AcDoc.ActiveLayer = oLayerS
        ' The tip is placed Matrix(235) short of the full length Matrix(14), measured from PtH.
        oBlockRef = Blocks.Item(OSpace.Name).InsertBlock(AcDoc.Utility.PolarPoint(PtH, W, Matrix(14) - Matrix(235)), Blockname, 1, 1, 1, W)

        ' The centre line runs from PtKopf to 3 units past Matrix(14), overshooting both ends.
        Line11 = Blocks.Item(OSpace.Name).AddLine(PtKopf, AcDoc.Utility.PolarPoint(PtH, W, Matrix(14) + 3))
        Line11.Layer = oLayer4.name

        ' Attributes are attached only after all geometry exists and before the block reference is
        ' inserted.
        Attribute_Zuweisen(sScdef, OSpace)

        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(D, OSpace.Name, 1, 1, 1, 0)

ErrorHandler:
        ' The normal path falls through to this label with Err.Number 0 and leaves here. After an
        ' error the message is shown, Err is cleared and the function ends.
        If Err.Number = 0 Then Return Nothing
        MsgBox(Err.Number & Space(1) & Err.Description, vbCritical + vbSystemModal, txScrewdesigner & " - BohrFlathead")
        Err.Clear()
    End Function
#End Region

End Class
