' Draws a screw as a new block definition in the active BricsCAD document and inserts it into
' model space. Blechschraub_Flathead reads the head text and table name from form controls and a
' row of values from Matrix, and fills a Scdef record with name, DIN, material and surface for the
' attributes. It then offsets points from the axis Pt1–Pt2 at angle W with PolarPoint, draws lines
' on one side and mirrors each across that axis, and sets layers by Verd. It inserts a head
' drawing chosen by the DIN key, adds a centre line, attaches attributes through
' Attribute_Zuweisen and places the finished block at Pt1 in SchraubeBlock.
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Core
Imports Teigha.Colors
Imports Common = Common_Application_Functions.Common_Application_Functions
Imports Ui = Bricscad_User_Windows.Bricscad_User_Windows
Imports System.runtime.interopServices.marshal
Imports BricscadGeometry
Imports System.Math
Imports Bricscad.ApplicationServices


Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "zeichnen"
    ''' <summary>
    ''' W is the axis direction in radians, as PolarPoint expects, and Verd selects the hidden
    ''' drawing style; nothing is returned, and the result is the block reference left in
    ''' SchraubeBlock.
    ''' </summary>
    Public Function Blechschraub_Flathead(ByRef Pt1, ByRef Pt2, ByRef W As Double, ByRef Verd As Boolean,
                         ByRef Ueberstand As Double, ByRef Matrix)
        Dim FPt1, FPt2, Pt1_2, Pt1_3, Pl0, PL1, PL2, PL3, PL4, PL5, PL6, PL7 As Object
        Dim AcDoclayerLine, AcDoclayerHatch, AcDoclayerCotour, FasadClayer As AcadLayer
        Dim AcadCenteLayer As Object
        Dim x(2) As Double
        Dim newblock As AcadBlockReference
        Dim Line01, Line02, Line03, Line04, Line05, Line06, Line07, Line08, Line09, Line10, Line11, hL1 As AcadLine
        Dim PtW As Object
        Dim i As Int16
        Dim Point(2) As Double
        Dim Blockname As String
        Dim varSCdef As Scdef
        Dim newBlk As AcadBlock
        Dim Dlayer As String
        Dim varVollkreis As Object

        ' Any runtime error jumps to L3 and skips the remaining steps, but entities already added
        ' to the new block definition stay there.
        On Error GoTo L3

        'Definieren von Layern  ------------------------------------------------------------------------------------
        AcDoclayerLine = Layer("S", "E", 0)
        FasadClayer = Layer("S", "HI", 0)
        AcDoclayerCotour = Layer("S", "C", 0)
        AcDoclayerHatch = Layer("S", "HA", 0)
        AcadCenteLayer = Layer("S", "Ce", 0)

        '---------------------------------------------------------------------------------------------------------
        'Deklaration der Variable Dlayer, welche als Text in der TextBox steht.
        Dlayer = Text_Kopf.Text

        varSCdef.sTxt = Dlayer
        ' The two facade texts become short keys so the later Select Case blocks can match them;
        ' any other text is kept and cut at "DIN" below.
        If Dlayer = "Fassadenschrauben mit Spitze ohne Dichtscheibe" Then
            Dlayer = "DIN FaSp"
        ElseIf Dlayer = "Fassadenschrauben ohne Spitze ohne Dichtscheibe" Then
            Dlayer = "DIN FaSt"
        End If
        Dim PTBNeu As Object
        PTBNeu = Tab_SC.Text

        varSCdef.sBN = Matrix(2)
        varSCdef.sTab = PTBNeu
        varSCdef.sü = Ueberstand

        varSCdef.sD = Matrix(3)
        varSCdef.sL = Matrix(14)
        varSCdef.sOberf = Matrix(20)
        varSCdef.SNR = 0
        ' InStr gives the position of "DIN", so "Blechschraube DIN 7981 C" becomes "DIN 7981 C";
        ' without "DIN", Mid gets start 0, raises an error and control goes to L3.
        i = InStr(1, Dlayer, "DIN")
        Dlayer = Mid(Dlayer, i)
        varSCdef.sDIN = Dlayer
        ' A material code of "St" becomes "Stahl", with Matrix(11) appended when it is not empty
        ' (for example "Stahl A2"); any other code is used unchanged.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Not Matrix(11).ToString = "" Then
                    varSCdef.sMat = "Stahl " & Matrix(11)
                Else
                    varSCdef.sMat = "Stahl"
                End If
            Else
                varSCdef.sMat = "Stahl"
            End If
        Else
            varSCdef.sMat = Matrix(19)
        End If
        Dim Gemeinsam As String
        Dim Blockname1 As String
        ' Whole seconds from Timer and Nummer are part of the name, so two blocks with otherwise
        ' equal data get different names.
        Gemeinsam = ("SC_SC" & "_" & Dlayer & "_" & Matrix(3) & "_" & Matrix(14) & "_" & varSCdef.sMat & "_" & varSCdef.sOberf & "_" & Fix(Timer) & "_" & Nummer)
        Blockname1 = Gemeinsam
        varSCdef.sName = Blockname1
        Dim bNewSCDef As Boolean
        bNewSCDef = True


        ' Wenn in Dlayer Blockname "DIN 7971 C", "DIN 7981 C", "DIN 7976 C", "DIN FaSp" steht, dann ist erweiterter BN = False (nicht notwendig)
        Select Case Dlayer
            ' These keys switch off bNewSCDef, which only moves the taper point PtW below.
            Case "DIN 7971 C", "DIN 7981 C", "DIN 7976 C", "DIN FaSp"
                bNewSCDef = False
        End Select


        x(1) = Convert.ToDouble(D1.Text)
        x(2) = Convert.ToDouble(D2.Text)
        'Punktdeklaration 
        Pt1_2 = Common.AcDoc.Utility.PolarPoint(Pt1, W - (PI), (x(1) + x(2)))

        ' Pt1_2 lies x(1)+x(2) behind Pt1 against direction W, and Pt1_3 lies Matrix(14) ahead of
        ' Pt1_2.
        Pt1_3 = Common.AcDoc.Utility.PolarPoint(Pt1_2, W, Matrix(14))
        FPt2 = Pt2
        ' The points built below sit on the +90° side of the axis, offset by half of Matrix(4) or
        ' Matrix(3); with Matrix(4)=4.2 the offset is 2.1.
        FPt1 = Common.AcDoc.Utility.PolarPoint(Pt1_2, W + PI / 2, Matrix(4) / 2)
        PL5 = Common.AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(4) / 2)
        PL6 = Common.AcDoc.Utility.PolarPoint(FPt2, W + PI / 2, Matrix(4) / 2)
        Pl0 = Common.AcDoc.Utility.PolarPoint(Pt1_2, W, Matrix(14) - Matrix(49))
        ' For those keys PtW lies at Matrix(14) - Matrix(49)/Matrix(3)*Matrix(4) from Pt1_2; with
        ' 20, 5, 4 and 2 this gives 20 - 2.5 = 17.5. Otherwise it lies at the end point Pt1_3.
        If bNewSCDef = False Then
            PtW = Common.AcDoc.Utility.PolarPoint(Pt1_2, W, Matrix(14) - (Matrix(49) / Matrix(3)) * Matrix(4))
        Else
            PtW = Pt1_3
        End If

        PL4 = Common.AcDoc.Utility.PolarPoint(PtW, W + (PI / 2), Matrix(4) / 2)
        PL1 = Common.AcDoc.Utility.PolarPoint(Pt1_2, W + (PI / 2), Matrix(3) / 2)
        PL2 = Common.AcDoc.Utility.PolarPoint(Pt1, W + (PI / 2), Matrix(3) / 2)
        PL3 = Common.AcDoc.Utility.PolarPoint(FPt2, W + (PI / 2), Matrix(3) / 2)
        PL7 = Common.AcDoc.Utility.PolarPoint(Pl0, W + (PI / 2), Matrix(3) / 2)

        ' The block base point is Pt1, and the block is later inserted at the same Point, so the
        ' geometry keeps its drawn world position.
        For i = 0 To 2
            Point(i) = Pt1(i)
        Next
        ' PtW is reused here as the start of the centre line, Matrix(18)+3 behind Pt1_2.
        PtW = Common.AcDoc.Utility.PolarPoint(Pt1_2, W + (PI), Matrix(18) + 3)

        newBlk = (Common.AcDoc.Blocks).Add(Point, Blockname1)


        ' Each line is drawn on one side and then mirrored across Pt1–Pt2; the mirrored copy lands
        ' in the same block and is kept in the next variable for layer assignment.
        Line01 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(Pt1_3, PL4)

        With Line01
            Line02 = .Mirror(Pt1, Pt2)
        End With

        Line03 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL4, PL7)

        With Line03
            Line04 = .Mirror(Pt1, Pt2)
        End With

        Line05 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL3, PL7)

        With Line05
            Line06 = .Mirror(Pt1, Pt2)
        End With
        'kontrolle, ob verdeckt
        If Verd = False Then
            ' Not hidden: this line starts at PL5 next to Pt1. Hidden: it starts at PL6 next to
            ' Pt2.
            Line07 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL5, PL4)
            With Line07
                Line08 = .Mirror(Pt1, Pt2)
            End With
        Else
            Line07 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL6, PL4)
            With Line07
                Line08 = .Mirror(Pt1, Pt2)
            End With
        End If
        Line07.Layer = AcDoclayerHatch.Name
        Line08.Layer = AcDoclayerHatch.Name

        Line09 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL2, PL3)
        With Line09
            Line10 = .Mirror(Pt1, Pt2)
        End With

        Line11 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PL1, PL2)
        With Line11
            .Layer = FasadClayer.Name
            hL1 = .Mirror(Pt1, Pt2)
        End With
        hL1.Layer = FasadClayer.Name
        ' Verd chooses the layer for the lines between PL2 and PL3 and their mirror.
        If Verd = True Then
            Line09.Layer = FasadClayer.Name
            Line10.Layer = FasadClayer.Name
        Else
            Line09.Layer = AcDoclayerLine.Name
            Line10.Layer = AcDoclayerLine.Name
        End If
        ' Both branches that are not Verd use AcDoclayerLine, so for Line01–Line06 only Verd
        ' decides between FasadClayer and AcDoclayerLine.
        If Verd = True OrElse varVollkreis < 0 Then
            If Verd = True Then
                Line01.Layer = FasadClayer.Name
                Line02.Layer = FasadClayer.Name
                Line03.Layer = FasadClayer.Name
                Line04.Layer = FasadClayer.Name
                Line05.Layer = FasadClayer.Name
                Line06.Layer = FasadClayer.Name
            Else
                Line01.Layer = AcDoclayerLine.Name
                Line02.Layer = AcDoclayerLine.Name
                Line03.Layer = AcDoclayerLine.Name
                Line04.Layer = AcDoclayerLine.Name
                Line05.Layer = AcDoclayerLine.Name
                Line06.Layer = AcDoclayerLine.Name
            End If
        Else
            Line01.Layer = AcDoclayerLine.Name
            Line02.Layer = AcDoclayerLine.Name
            Line03.Layer = AcDoclayerLine.Name
            Line04.Layer = AcDoclayerLine.Name
            Line05.Layer = AcDoclayerLine.Name
            Line06.Layer = AcDoclayerLine.Name
        End If
        ' The head drawing file is chosen by the DIN key and inserted at Pt1_2 with rotation W.
        ' The X scale is Matrix(18), and the Y scale is Matrix(17) or Matrix(10). Keys not listed
        ' insert no head, and newblock stays Nothing.
        Select Case Dlayer
            Case "DIN 7971 C", "DIN 7971 F"
                Common.AcDoc.ActiveLayer = AcDoclayerLine

                Blockname = Blocksource & "Blech DIN 7971.dwg"


                newblock = (Common.AcDoc.Blocks.Item(newBlk.Name)).InsertBlock(Pt1_2, Blockname, Matrix(18), Matrix(17), 1, W)

                '-------------------------------------------------------------------------------------------------------------
            Case "DIN 7981 C", "DIN 7981 F"
                Common.AcDoc.ActiveLayer = AcDoclayerLine

                Blockname = Blocksource & "Blech DIN 7981.dwg"


                newblock = Common.AcDoc.Blocks.Item(newBlk.Name).InsertBlock(Pt1_2, Blockname, Matrix(18), Matrix(17), 1, W)

                '-------------------------------------------------------------------------------------------------------------
            Case "DIN 7976 C"
                Common.AcDoc.ActiveLayer = AcDoclayerLine

                Blockname = Blocksource & "Blech DIN 7976.dwg"


                newblock = Common.AcDoc.Blocks.Item(newBlk.Name).InsertBlock(Pt1_2, Blockname, Matrix(18), Matrix(10), 1, W)

                '-------------------------------------------------------------------------------------------------------------
            Case "DIN FaSp", "DIN FaSt"
                'Fassadenschraube mit Spitze
                'Fassadenschraube OHNE Spitze
                Common.AcDoc.ActiveLayer = AcDoclayerLine
                Blockname = Blocksource & "Fassade.dwg"

                '-------------------------------------------------------------------------------------------------------------
                newblock = Common.AcDoc.Blocks.Item(newBlk.Name).InsertBlock(Pt1_2, Blockname, Matrix(18), Matrix(10), 1, W)
        End Select

        Dim hLine08 As AcadLine
        ' The centre line runs from PtW to 3 units past Pt1_3, which is Matrix(14)+3 from Pt1_2,
        ' so it overhangs both ends.
        hLine08 = (Common.AcDoc.Blocks.Item(newBlk.Name)).AddLine(PtW, Common.AcDoc.Utility.PolarPoint(Pt1_2, W, Matrix(14) + 3))

        With hLine08
            .Layer = AcadCenteLayer.name
        End With

        'Attribut-Zuweisen
        Call Attribute_Zuweisen(varSCdef, newBlk)

        ' Scale 1 and rotation 0 are used because the block geometry already carries the rotation
        ' W.
        SchraubeBlock = Common.AcDoc.ModelSpace.InsertBlock(Point, newBlk.Name, 1, 1, 1, 0)


L3:
        ' The error number, description and method name are shown, and Err is then cleared so no
        ' error state remains once the function returns.
        If Err.Number <> 0 Then
            MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal,
               txScrewdesigner & " -Blechschraub_Flathead")
            Err.Clear()
        End If
    End Function

#End Region

End Class
