' Draws a facade screw as a side-view block. The screw axis runs from Pt1 toward Pt2 at angle W.
' One half of the outline is built from polar offsets, and each line is mirrored across that axis.
' Line layers depend on the Verd flag and on the sign of Ueberstand. Screw data from Matrix and
' the form fields is collected in a Scdef record and handed to Attribute_Zuweisen, and then the
' block is inserted into model space and kept in SchraubeBlock. Any runtime error jumps to one
' handler that reports it in a message box.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports BricscadApp
Imports BricscadDb
Imports Bricscad.EditorInput
Imports System.Math

Partial Public Class clsScrewdesigner
    Inherits UserControl

    Function Fassadenschraub(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        Dim Dis(2) As Double
        Dim Dur(2) As Double
        Dim Def As Scdef
        On Error GoTo Fehler
        Dim ve As AcadLayer
        Dim hi As AcadLayer
        Dim C As AcadLayer
        Dim Ha As AcadLayer
        Dim Ce As Object
        ve = Layer("S", "E", 0)
        hi = Layer("S", "HI", 0)
        C = Layer("S", "C", 0)
        Ha = Layer("S", "HA", 0)
        Ce = Layer("S", "Ce", 0)
        Dim Nimm As Object
        Dim SNummer As Short
        Dim Dinsc As String
        Nimm = Nothing
        Dim Sckopf As Object

        Dim pbis As Object

        Dim PtM As Object
        Dim PtM1 As Object
        Dim PtM0 As Object
        Dim PtM2 As Object
        Dim PtM3 As Object
        Dim Point21 As Object
        Dim Point0 As Object
        Dim Point1 As Object
        Dim Point2 As Object
        Dim Point5 As Object
        Dim Point6 As Object
        Dim Point7 As Object

        '***** Attribute des Schraubenblocks
        Dim sName As String
        Dim Bl As AcadBlock
        Dim Verdeckt As Boolean
        Dim AtName As Object
        ' The two long facade labels are mapped to short codes. Any other label passes through and
        ' is later cut so that it starts at its first "DIN".
        Dinsc = Text_Kopf.Text
        Select Case Dinsc
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                Dinsc = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                Dinsc = "DIN FaStDi"
        End Select
        AtName = Tab_SC.Text
        Def.sBN = Matrix(2)
        Def.sTab = AtName
        Def.sü = Ueberstand                     'eingetragen
        Def.sD = Matrix(3)
        Def.sL = Matrix(14)
        Def.sOberf = Matrix(20)
        Def.SNR = 0
        Def.sTxt = Text_Kopf.Text
        SNummer = InStr(1, Dinsc, "DIN", CompareMethod.Binary)
        Dinsc = Mid(Dinsc, SNummer)
        Def.sDIN = Dinsc
        ' Steel ("St") becomes "Stahl", with Matrix(11) appended only when that entry is present
        ' and not empty. Any other material code is used as it stands.
        If Matrix(19) = "St" Then
            If Not IsNothing(Matrix(11)) Then
                If Not Matrix(11).ToString = "" Then
                    Def.sMat = "Stahl " & Matrix(11)
                Else
                    Def.sMat = "Stahl"
                End If
            Else
                Def.sMat = "Stahl"
            End If
        Else
            Def.sMat = Matrix(19)
        End If
        'Blockname festlegen
        sName = "SC_SC_" & Dinsc & "_" & Matrix(3) & "_" & Matrix(14) & "_" & Def.sMat & "_" & Def.sOberf & "_" & Fix(DateAndTime.Timer) & "_" & Nummer

        ' sName joins type, diameter, length, material, finish, the whole seconds of
        ' DateAndTime.Timer and Nummer. Definitions made in different seconds therefore get
        ' different names.
        Def.sName = sName
        ' Only the pointed type clears Verdeckt, which gives it its own Point5 further below.
        Verdeckt = True
        Select Case Dinsc
            Case "DIN FaSpDi"
                Verdeckt = False
        End Select

        Dur(1) = Convert.ToDouble(D1.Text)
        Dur(2) = Convert.ToDouble(D2.Text)
        ' PtM is placed D1+D2 behind Pt1, opposite to W. For example, with D1=1.5 and D2=2, PtM
        ' lies 3.5 back. With Matrix(14)=25, PtM0 then lies 21.5 beyond Pt1.
        PtM = AcDoc.Utility.PolarPoint(Pt1, W - PI, Dur(1) + Dur(2))
        PtM0 = AcDoc.Utility.PolarPoint(PtM, W, Matrix(14))
        PtM1 = Pt2
        PtM2 = AcDoc.Utility.PolarPoint(PtM, W + PI / 2, Matrix(4) / 2)
        PtM3 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(4) / 2)
        Point1 = AcDoc.Utility.PolarPoint(PtM1, W + PI / 2, Matrix(4) / 2)
        Point6 = AcDoc.Utility.PolarPoint(PtM, W, Matrix(14) - Matrix(49))
        If Verdeckt = False Then
            ' The end length is shortened by Matrix(49) scaled by Matrix(4)/Matrix(3). For
            ' example, 25 - 5/5.5*4 gives about 21.36.
            Point5 = AcDoc.Utility.PolarPoint(PtM, W, Matrix(14) - Matrix(49) / Matrix(3) * Matrix(4))
        Else
            Point5 = PtM0
        End If

        Point21 = AcDoc.Utility.PolarPoint(Point5, W + PI / 2, Matrix(4) / 2)
        Point2 = AcDoc.Utility.PolarPoint(PtM, W + PI / 2, Matrix(3) / 2)
        Point7 = AcDoc.Utility.PolarPoint(Pt1, W + PI / 2, Matrix(3) / 2)
        Point0 = AcDoc.Utility.PolarPoint(PtM1, W + PI / 2, Matrix(3) / 2)
        pbis = AcDoc.Utility.PolarPoint(Point6, W + PI / 2, Matrix(3) / 2)

        ' Only X coordinates are compared. The outer end Point0 is pulled back to pbis when pbis
        ' lies left of it, and Point1 switches to Point21 when Point5 lies left of Pt2.
        If pbis(0) < Point0(0) Then Point0 = pbis
        If Point5(0) < PtM1(0) Then Point1 = Point21
        ' Pt1 is copied into a Double array, which becomes both the block base point and the
        ' insertion point. With scale 1 and rotation 0, the entities drawn in world coordinates
        ' therefore land where they were computed.
        For SNR As Short = 0 To 2
            Dis(SNR) = Pt1(SNR)
        Next
        ' The centre line starts Matrix(18)+3 behind PtM.
        Nimm = AcDoc.Utility.PolarPoint(PtM, W + PI, Matrix(18) + 3)

        'Block erstellen
        Bl = AcDoc.Blocks.Add(Dis, sName)

        '*****Mutterblock bearbeiten
        Dim line_1 As AcadLine

        ' Each contour line is drawn on one side of the axis, and Mirror across Pt1-Pt2 creates
        ' its twin. Every layer change below is applied to both copies.
        line_1 = AcDoc.Blocks.Item(Bl.Name).AddLine(PtM0, Point21)
        Dim line_11 As AcadLine
        line_11 = line_1.Mirror(Pt1, Pt2)
        Dim line_2 As AcadLine
        line_2 = AcDoc.Blocks.Item(Bl.Name).AddLine(Point21, pbis)
        Dim line_22 As AcadLine
        line_22 = line_2.Mirror(Pt1, Pt2)
        Dim line_3 As AcadLine
        line_3 = AcDoc.Blocks.Item(Bl.Name).AddLine(Point0, pbis)
        Dim line_33 As AcadLine
        line_33 = line_3.Mirror(Pt1, Pt2)

        Dim line_4 As AcadLine
        Dim line_44 As AcadLine
        ' A hidden screw runs line_4 only from Point1, while a visible one runs it from PtM3. In
        ' both cases the line goes on the Ha layer.
        If Verd = False Then
            line_4 = AcDoc.Blocks.Item(Bl.Name).AddLine(PtM3, Point21)
            line_44 = line_4.Mirror(Pt1, Pt2)
        Else
            line_4 = AcDoc.Blocks.Item(Bl.Name).AddLine(Point1, Point21)
            line_44 = line_4.Mirror(Pt1, Pt2)
        End If

        line_4.Layer = Ha.Name
        line_44.Layer = Ha.Name

        Dim line_5 As AcadLine
        line_5 = AcDoc.Blocks.Item(Bl.Name).AddLine(Point7, Point0)
        Dim line_55 As AcadLine
        line_55 = line_5.Mirror(Pt1, Pt2)

        Dim line_6 As AcadLine
        line_6 = AcDoc.Blocks.Item(Bl.Name).AddLine(Point2, Point7)
        line_6.Layer = hi.Name
        Dim line_66 As AcadLine
        line_66 = line_6.Mirror(Pt1, Pt2)
        line_66.Layer = hi.Name

        If Verd = True Then
            line_5.Layer = hi.Name
            line_55.Layer = hi.Name
        Else
            line_5.Layer = ve.Name
            line_55.Layer = ve.Name
        End If

        ' A concealed screw is hidden to its tip when it ends inside the parts (negative overhang).
        If Ueberstand < 0 Then
            If Verd = True Then
                line_1.Layer = hi.Name
                line_11.Layer = hi.Name
                line_2.Layer = hi.Name
                line_22.Layer = hi.Name
                line_3.Layer = hi.Name
                line_33.Layer = hi.Name
            Else
                line_1.Layer = ve.Name
                line_11.Layer = ve.Name
                line_2.Layer = ve.Name
                line_22.Layer = ve.Name
                line_3.Layer = ve.Name
                line_33.Layer = ve.Name
            End If
        Else
            line_1.Layer = ve.Name
            line_11.Layer = ve.Name
            line_2.Layer = ve.Name
            line_22.Layer = ve.Name
            line_3.Layer = ve.Name
            line_33.Layer = ve.Name
        End If
        '*********Dichtung
        Select Case Dinsc
            Case "DIN FaSpDi", "DIN FaStDi"
                ' The active layer is switched to ve before the washer block is inserted.
                AcDoc.ActiveLayer = ve
                Dim Blockname As String
                Blockname = Blocksource & "Fassade Dicht.dwg"
                Dim Bogen10 As AcadBlockReference
                ' The washer drawing is loaded from the Blocksource path. It is placed at PtM with
                ' X scale Matrix(18), Y scale Matrix(10) and rotation W.
                Bogen10 = AcDoc.Blocks.Item(Bl.Name).InsertBlock(PtM, Blockname, Matrix(18), Matrix(10), 1, W)
        End Select

        Dim Line7 As AcadLine
        ' The centre line ends 3 units past the far end of length Matrix(14) and goes on the Ce
        ' layer.
        Line7 = AcDoc.Blocks.Item(Bl.Name).AddLine(Nimm, AcDoc.Utility.PolarPoint(PtM, W, Matrix(14) + 3))
        Line7.Layer = Ce.name
        'Attribute festlegen
        Attribute_Zuweisen(Def, Bl)

        ' The reference is created only after Attribute_Zuweisen has handled the definition.
        SchraubeBlock = AcDoc.ModelSpace.InsertBlock(Dis, Bl.Name, 1, 1, 1, 0.0)

        Exit Function
Fehler:
        ' Style 4096 makes the box system-modal. Err.Clear resets the error state before the
        ' function exits without setting a return value.
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + 4096, txScrewdesigner & " - Fassadenschraub")
        Err.Clear()
    End Function
End Class
