' Builds a side-view drawing of a countersunk metric screw as a named block, fills it with
' attribute values, and inserts one reference to it into model space. Senkmetrisch reads sizes
' from the Matrix array and from the form's text boxes. It computes the outline points by polar
' steps from Pt1 along angle W and perpendicular to it. It draws one half of the outline and
' mirrors each line about the line through Pt1 and Pt2, then adds standard head drawings and an
' axis line. MdlGrpOnOff, Verd and the sign of Ueberstand decide which lines exist and which layer
' each one gets.
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports BricscadDb

Imports System.Math

Imports Bricscad.Windows

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pt1 is the block base point and Pt2 sets the mirror axis with it. W is the axis angle in
    ''' radians and feeds every PolarPoint call. Nothing is assigned to the function name, so it
    ''' returns Nothing; its effect is the new block and the SchraubeBlock reference.
    ''' </summary>
    Public Function Senkmetrisch(ByRef Pt1 As Object, ByRef Pt2 As Object,
            ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)

        'Pt1   t Einfügepunkt 
        'W    t Winkel der Schraube
        'Verd  t Verdeckt gezeichnet
        'ueberstand t wenn es <0 ist,dann wird das Mantelvolumen berechnet

        Dim Tmpline3 As Object = Nothing
        Dim Tmpline1 As AcadLine
        Dim Tmpline2 As AcadLine
        Dim Tmpline4 As AcadLine
        Dim Tmpline5 As AcadLine
        Dim Tmpline6 As AcadLine
        Dim Tmpline7 As AcadLine
        Dim Tmpline8 As AcadLine
        Dim Tmpline9 As AcadLine
        Dim Tmpline10 As AcadLine
        Dim Tmpline12 As Object
        Dim Tmpline13 As Object
        Dim Tmpline14 As Object
        Dim Tmpline15 As Object
        Dim Tmpline16 As Object
        Dim Tmpline17 As AcadLine
        Dim Tmpline18 As Object
        Dim Tmpline19 As AcadLine
        Dim Tmpline20 As Object
        Dim Achslinie As AcadLine
        Dim TmpHead As AcadBlockReference
        Dim tmpzahl As Short
        Dim i As Short
        Dim LayerMitte As AcadLayer
        Dim LayerAussen As AcadLayer
        Dim LayerBoden As AcadLayer
        Dim LayerVerdeckt As AcadLayer
        Dim LayerSchraube As Object
        Dim Tmppt1 As Object
        Dim Tmppt2 As Object
        Dim Tmppt3 As Object
        Dim Tmppt4 As Object
        Dim Tmppt5 As Object
        Dim Tmppt6 As Object
        Dim Tmppt9 As Object
        Dim pt2_pol As Object
        Dim ptm_pol As Object
        Dim ptU1_pol As Object
        Dim pt1_pol_u As Object
        Dim ptU1_pol_u As Object
        Dim ptm_pol_u As Object
        Dim Ptu2_pol_u As Object
        Dim tabtxt As Object

        Dim Pt1_tmp(2) As Double
        Dim UN(6) As Double
        Dim FussL As Object = Nothing
        Dim FussL2 As Object = Nothing
        Dim pt1_pol As Object = Nothing
        Dim PtAchse As Object = Nothing
        Dim Tmpline11 As AcadLine = Nothing
        Dim tmpbname As String
        Dim Schraubenblock As AcadBlock = Nothing
        Dim HeadSetSet As New Scdef
        Dim AName As String
        Dim putzstr As String

        Dim MdlGrpOnOff As Short = 0

        ' Any runtime error, such as a non-numeric D3–D6 text, jumps to ErrorHandler. Entities
        ' added before that point stay in the drawing.
        On Error GoTo ErrorHandler

        LayerMitte = Layer("S", "E", 0)
        LayerBoden = Layer("S", "HI", 0)
        LayerAussen = Layer("S", "C", 0)
        LayerVerdeckt = Layer("S", "HA", 0)
        LayerSchraube = Layer("S", "Ce", 0)

        ' The second check runs after this one, so when both texts match, MdlGrpOnOff ends as 6.
        ' It stays 0 when neither matches, and only 0, 5 and 6 occur.
        If InStr(1, Text_M_1.Text, "utmutter") > 0 Then
            MdlGrpOnOff = 5 '=5 zugehörigkeit MODELLGRUPPE und Auswahl 
        End If

        If InStr(1, Text_M_2.Text, "utmutter") > 0 Then
            MdlGrpOnOff = 6 '=6 zugehörigkeit MODELLGRUPPE 
        End If

        tabtxt = Tab_SC.Text
        HeadSetSet.sTab = tabtxt

        putzstr = Text_Kopf.Text
        HeadSetSet.sTxt = putzstr

        HeadSetSet.sTxt = putzstr

        ' InStr returns the 1-based position of "DIN", and Mid keeps the text from there. For
        ' example "Senkschraube DIN 7991" gives "DIN 7991", which the head Select Case below
        ' matches. With no "DIN", InStr gives 0, Mid rejects a start of 0, and control goes to
        ' ErrorHandler.
        tmpzahl = InStr(1, putzstr, "DIN")
        putzstr = Mid(putzstr, tmpzahl)
        HeadSetSet.sDIN = putzstr

        ' Matrix(19) = "St" gives "Stahl", plus Matrix(11) after a space when that is set and
        ' non-empty. Any other value is used as the material text unchanged.
        If Matrix(19) = "St" Then  'Material Abfrage
            If Not IsNothing(Matrix(11)) Then
                If (Matrix(11).ToString <> "") Then
                    HeadSetSet.sMat = "Stahl " & Matrix(11)
                Else
                    HeadSetSet.sMat = "Stahl"
                End If
            Else
                HeadSetSet.sMat = "Stahl"
            End If
        Else
            HeadSetSet.sMat = Matrix(19)
        End If

        HeadSetSet.sBN = Matrix(2)
        HeadSetSet.sD = Matrix(3)
        HeadSetSet.sL = Matrix(14)
        HeadSetSet.sOberf = Matrix(20)
        ' The block name joins DIN text, Matrix(3), Matrix(14), material, Matrix(20), whole
        ' seconds since midnight from Timer, and Nummer. The time part keeps repeated designs from
        ' reusing one block name, as long as they are at least a second apart or Nummer differs.
        AName = "SC_SC_" & putzstr & "_" & Matrix(3) & "_" & Matrix(14) & "_" & HeadSetSet.sMat & "_" & HeadSetSet.sOberf & "_" & Fix(Timer) & "_" & Nummer
        HeadSetSet.sName = AName

        HeadSetSet.sü = Ueberstand

        ' UN(3) to UN(6) are axial lengths added past Pt2 to place the foot points FussL and
        ' FussL2. Indices 0–2 of UN are left unused.
        UN(3) = Convert.ToDouble(D3.Text)
        UN(4) = Convert.ToDouble(D4.Text)
        UN(5) = Convert.ToDouble(D5.Text)
        UN(6) = Convert.ToDouble(D6.Text)

        ' This branch handles a positive Matrix(6), which is used as the axial length from pt1_pol
        ' to ptU1_pol. A value of "0" or "" goes to the Select Case further down. A negative value
        ' matches neither, so Schraubenblock stays Nothing and the later Schraubenblock.Name
        ' access raises an error.
        If (CStr(Matrix(6)) <> "" AndAlso Matrix(6) > 0) Then
            If Matrix(6).ToString <> "" Then
                ' pt1_pol lies Matrix(18) along the axis from Pt1, and pt2_pol lies Matrix(14)
                ' along it. Points with the suffix _u are offset sideways by W + PI/2, at half of
                ' Matrix(4).
                pt1_pol = Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
                pt2_pol = Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
                ptm_pol = Pt2

                ptU1_pol = Common.AcDoc.Utility.PolarPoint(pt1_pol, W, Matrix(6))
                pt1_pol_u = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI / 2, Matrix(4) / 2)
                ptU1_pol_u = Common.AcDoc.Utility.PolarPoint(ptU1_pol, W + PI / 2, Matrix(4) / 2)
                ptm_pol_u = Common.AcDoc.Utility.PolarPoint(ptm_pol, W + PI / 2, Matrix(4) / 2)
                ' FussL2 is the foot point on the Matrix(4) radius, placed UN(3)+UN(4)+UN(5)+UN(6)
                ' beyond Pt2.
                FussL2 = Common.AcDoc.Utility.PolarPoint(ptm_pol_u, W, UN(3) + UN(4) + UN(5) + UN(6))

                Ptu2_pol_u = Common.AcDoc.Utility.PolarPoint(pt2_pol, W + PI / 2, Matrix(4) / 2)
                ' Tmppt1, Tmppt2, Tmppt4 and Tmppt6 sit on the Matrix(13)/2 radius at pt1_pol,
                ' ptU1_pol, Pt2 and pt2_pol.
                Tmppt1 = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI / 2, Matrix(13) / 2)
                Tmppt2 = Common.AcDoc.Utility.PolarPoint(ptU1_pol, W + PI / 2, Matrix(13) / 2)
                ' The axial step (Matrix(13) − Matrix(4))/2 equals the radial gap between the two
                ' radii, so the line from ptU1_pol_u to Tmppt3 runs at 45°. For example,
                ' Matrix(13)=8 and Matrix(4)=6.5 give a step of 0.75 both ways. Tmppt5 uses the
                ' same step backwards from pt2_pol.
                Tmppt3 = Common.AcDoc.Utility.PolarPoint(Tmppt2, W, (Matrix(13) - Matrix(4)) / 2)
                Tmppt4 = Common.AcDoc.Utility.PolarPoint(ptm_pol, W + PI / 2, Matrix(13) / 2)

                ' Mode 6 leaves UN(6) out of the foot length. For example, UN values 2, 8, 1.5 and
                ' 10 reach 21.5 past Pt2 in modes 0 and 5, but only 11.5 in mode 6.
                Select Case MdlGrpOnOff ' Modellgruppe 
                    Case 0, 5
                        FussL = Common.AcDoc.Utility.PolarPoint(Tmppt4, W, UN(3) + UN(4) + UN(5) + UN(6))
                    Case 6
                        FussL = Common.AcDoc.Utility.PolarPoint(Tmppt4, W, UN(3) + UN(4) + UN(5))
                End Select

                Tmppt6 = Common.AcDoc.Utility.PolarPoint(pt2_pol, W + PI / 2, Matrix(13) / 2)
                Tmppt5 = Common.AcDoc.Utility.PolarPoint(Tmppt6, W + PI, (Matrix(13) - Matrix(4)) / 2)

                ' Pt1 is an untyped Object, so its three coordinates are copied into a Double
                ' array for Blocks.Add and the model-space InsertBlock.
                For i = 0 To 2
                    Pt1_tmp(i) = Pt1(i)
                Next

                ' PtAchse goes back Matrix(18)+3 from pt1_pol, which puts it 3 units before Pt1.
                ' With the end point Matrix(14)+3 from Pt1, the axis line overshoots the screw by
                ' 3 at both ends.
                PtAchse = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI, Matrix(18) + 3)

                ' For the envelope (Ueberstand < 0), the foot and Pt2 points collapse onto the tip
                ' points Tmppt5 and Ptu2_pol_u. The lines from Tmppt4 to FussL and from FussL2 to
                ' Ptu2_pol_u then have zero length.
                If Ueberstand < 0 Then ' Mantelvolumen
                    Tmppt4 = Tmppt5
                    FussL = Tmppt5
                    FussL2 = Ptu2_pol_u
                    ptm_pol_u = Ptu2_pol_u
                End If

                ' The block base is Pt1, and the model-space reference is inserted at Pt1 with
                ' scale 1 and rotation 0. So the world coordinates used for AddLine land where
                ' they were computed.
                Schraubenblock = Common.AcDoc.Blocks.Add(Pt1_tmp, (AName))

                ' Each half line is mirrored about the line through Pt1 and Pt2 to make the
                ' opposite half. Mirror returns the new copy, and both copies get their layer set
                ' explicitly.
                Tmpline9 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(pt2_pol, Ptu2_pol_u)
                Tmpline1 = Tmpline9.Mirror(Pt1, Pt2)
                Tmpline10 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Ptu2_pol_u, Tmppt5)
                Tmpline2 = Tmpline10.Mirror(Pt1, Pt2)

                ' Tmpline11 and its mirror exist only in mode 0. The layer code below checks the
                ' same condition before touching them, because otherwise they are Nothing.
                If MdlGrpOnOff < 1 Then ' Modellgruppe 
                    Tmpline11 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL, Tmppt5)
                    Tmpline3 = Tmpline11.Mirror(Pt1, Pt2)
                End If

                ' The net result is that these outline lines go to LayerBoden only when Ueberstand
                ' < 0 and Verd are both set. Every other case uses LayerMitte.
                If Ueberstand < 0 Then
                    If verd Then
                        Tmpline9.Layer = LayerBoden.Name
                        Tmpline1.Layer = LayerBoden.Name
                        Tmpline10.Layer = LayerBoden.Name
                        Tmpline2.Layer = LayerBoden.Name
                        If MdlGrpOnOff < 1 Then
                            Tmpline11.Layer = LayerBoden.Name
                            Tmpline3.Layer = LayerBoden.Name
                        End If

                    Else
                        Tmpline9.Layer = LayerMitte.Name
                        Tmpline1.Layer = LayerMitte.Name
                        Tmpline10.Layer = LayerMitte.Name
                        Tmpline2.Layer = LayerMitte.Name
                        If MdlGrpOnOff < 1 Then
                            Tmpline11.Layer = LayerMitte.Name
                            Tmpline3.Layer = LayerMitte.Name
                        End If
                    End If
                Else
                    Tmpline9.Layer = LayerMitte.Name
                    Tmpline1.Layer = LayerMitte.Name
                    Tmpline10.Layer = LayerMitte.Name
                    Tmpline2.Layer = LayerMitte.Name
                    If MdlGrpOnOff < 1 Then
                        Tmpline11.Layer = LayerMitte.Name
                        Tmpline3.Layer = LayerMitte.Name
                    End If
                End If

                ' The hidden-style lines on LayerVerdeckt are drawn whenever Verd is False. When
                ' Verd is True they are drawn only if Ueberstand is not negative, so only the
                ' hidden envelope leaves them out.
                If verd = False Then
                    Tmpline4 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL2, Ptu2_pol_u)
                    Tmpline12 = Tmpline4.Mirror(Pt1, Pt2)

                    Tmpline5 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt5, Common.AcDoc.Utility.PolarPoint(Tmppt5, W - PI / 2, Matrix(13) / 2))
                    Tmpline13 = Tmpline5.Mirror(Pt1, Pt2)

                    Tmpline4.Layer = LayerVerdeckt.Name
                    Tmpline12.Layer = LayerVerdeckt.Name
                    Tmpline5.Layer = LayerVerdeckt.Name
                    Tmpline13.Layer = LayerVerdeckt.Name
                Else
                    If Not (Ueberstand < 0) Then
                        Tmpline4 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL2, Ptu2_pol_u)
                        Tmpline12 = Tmpline4.Mirror(Pt1, Pt2)

                        Tmpline5 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt5, Common.AcDoc.Utility.PolarPoint(Tmppt5, W - PI / 2, Matrix(13) / 2))
                        Tmpline13 = Tmpline5.Mirror(Pt1, Pt2)

                        Tmpline4.Layer = LayerVerdeckt.Name
                        Tmpline12.Layer = LayerVerdeckt.Name
                        Tmpline5.Layer = LayerVerdeckt.Name
                        Tmpline13.Layer = LayerVerdeckt.Name
                    End If
                End If

                ' This line runs from Tmppt4 to FussL and always goes to LayerBoden, whatever Verd
                ' is.
                Tmpline6 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt4, FussL)
                Tmpline14 = Tmpline6.Mirror(Pt1, Pt2)

                Tmpline6.Layer = LayerBoden.Name
                Tmpline14.Layer = LayerBoden.Name

                Tmpline7 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt1, Tmppt4)
                Tmpline15 = Tmpline7.Mirror(Pt1, Pt2)

                If verd Then
                    Tmpline7.Layer = LayerBoden.Name
                    Tmpline15.Layer = LayerBoden.Name

                Else
                    Tmpline7.Layer = LayerMitte.Name
                    Tmpline15.Layer = LayerMitte.Name
                End If

                ' The thread-transition lines between ptU1_pol and the chamfer, and the line from
                ' ptU1_pol to Tmppt2, are added only when Verd is False.
                If verd = False Then
                    Tmpline8 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(ptU1_pol_u, ptm_pol_u)
                    Tmpline16 = Tmpline8.Mirror(Pt1, Pt2)

                    Tmpline17 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(ptU1_pol_u, Tmppt3)
                    Tmpline18 = Tmpline17.Mirror(Pt1, Pt2)

                    Tmpline19 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(ptU1_pol, Tmppt2)
                    Tmpline20 = Tmpline19.Mirror(Pt1, Pt2)

                    Tmpline8.Layer = LayerVerdeckt.Name
                    Tmpline16.Layer = LayerVerdeckt.Name
                    Tmpline17.Layer = LayerVerdeckt.Name
                    Tmpline18.Layer = LayerVerdeckt.Name
                    Tmpline19.Layer = LayerVerdeckt.Name
                    Tmpline20.Layer = LayerVerdeckt.Name
                End If
            End If
        End If

        ' Matrix(6) is compared as text here, so "0" or an empty value selects this branch. The
        ' positive-value branch above and this one do not both run for the same value.
        Select Case Matrix(6)
            Case "0", ""

                pt1_pol = Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(18))
                pt2_pol = Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14))
                ptm_pol = Pt2

                pt1_pol_u = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI / 2, Matrix(4) / 2)
                ptm_pol_u = Common.AcDoc.Utility.PolarPoint(ptm_pol, W + PI / 2, Matrix(4) / 2)

                ' The same foot-length rule applies here as above: mode 6 leaves out UN(6).
                Select Case MdlGrpOnOff
                    Case 0, 5
                        FussL2 = Common.AcDoc.Utility.PolarPoint(ptm_pol_u, W, UN(3) + UN(4) + UN(5) + UN(6))
                    Case 6
                        FussL2 = Common.AcDoc.Utility.PolarPoint(ptm_pol_u, W, UN(3) + UN(4) + UN(5))
                End Select

                Ptu2_pol_u = Common.AcDoc.Utility.PolarPoint(pt2_pol, W + PI / 2, Matrix(4) / 2)

                Tmppt1 = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI / 2, Matrix(13) / 2)
                ' Tmppt9 moves from Tmppt1 along the axis by (Matrix(13) − 0.476·Matrix(17))/2.
                ' The line from Tmppt9 to the 0.476·Matrix(17)/2 radius at pt1_pol therefore has
                ' equal axial and radial extent. For example, Matrix(13)=8 and Matrix(17)=10 give
                ' 1.62 both ways.
                Tmppt9 = Common.AcDoc.Utility.PolarPoint(Tmppt1, W, (Matrix(13) - 0.476 * Matrix(17)) / 2) 'Senkkopf
                Tmppt4 = Common.AcDoc.Utility.PolarPoint(ptm_pol, W + PI / 2, Matrix(13) / 2)

                ' FussL is Tmppt4 for every mode in this branch, so the line from Tmppt4 to FussL
                ' below starts and ends at the same point.
                Select Case MdlGrpOnOff
                    Case 0, 5
                        FussL = Tmppt4
                    Case 6
                        FussL = Tmppt4
                End Select

                Tmppt6 = Common.AcDoc.Utility.PolarPoint(pt2_pol, W + PI / 2, Matrix(13) / 2)
                Tmppt5 = Common.AcDoc.Utility.PolarPoint(Tmppt6, W + PI, (Matrix(13) - Matrix(4)) / 2)

                For i = 0 To 2
                    Pt1_tmp(i) = Pt1(i)
                Next

                PtAchse = Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI, Matrix(18) + 3)

                ' The envelope redirection works the same way as in the branch above.
                If Ueberstand < 0 Then ' Mantelvolumen
                    Tmppt4 = Tmppt5
                    FussL = Tmppt5
                    FussL2 = Ptu2_pol_u
                    ptm_pol_u = Ptu2_pol_u
                End If

                Schraubenblock = Common.AcDoc.Blocks.Add(Pt1_tmp, (AName))

                Tmpline9 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(pt2_pol, Ptu2_pol_u)
                Tmpline1 = Tmpline9.Mirror(Pt1, Pt2)
                Tmpline10 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Ptu2_pol_u, Tmppt5)
                Tmpline2 = Tmpline10.Mirror(Pt1, Pt2)
                ' Unlike the branch above, the line from FussL to Tmppt5 and its mirror are drawn
                ' for every mode.
                Tmpline11 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL, Tmppt5)
                Tmpline3 = Tmpline11.Mirror(Pt1, Pt2)

                If Ueberstand < 0 Then ' Mantelvolumen
                    If verd Then
                        Tmpline9.Layer = LayerBoden.Name
                        Tmpline1.Layer = LayerBoden.Name
                        Tmpline10.Layer = LayerBoden.Name
                        Tmpline2.Layer = LayerBoden.Name
                        Tmpline11.Layer = LayerBoden.Name
                        Tmpline3.Layer = LayerBoden.Name
                    Else
                        Tmpline9.Layer = LayerMitte.Name
                        Tmpline1.Layer = LayerMitte.Name
                        Tmpline10.Layer = LayerMitte.Name
                        Tmpline2.Layer = LayerMitte.Name
                        Tmpline11.Layer = LayerMitte.Name
                        Tmpline3.Layer = LayerMitte.Name
                    End If
                Else
                    Tmpline9.Layer = LayerMitte.Name
                    Tmpline1.Layer = LayerMitte.Name
                    Tmpline10.Layer = LayerMitte.Name
                    Tmpline2.Layer = LayerMitte.Name
                    Tmpline11.Layer = LayerMitte.Name
                    Tmpline3.Layer = LayerMitte.Name
                End If

                ' This runs after the Verd and Ueberstand layer choice and overrides it. With any
                ' model-group mode, all six outline lines end on LayerBoden.
                If MdlGrpOnOff > 0 Then ' Modellgruppe 
                    Tmpline11.Layer = LayerBoden.Name
                    Tmpline3.Layer = LayerBoden.Name
                    Tmpline10.Layer = LayerBoden.Name
                    Tmpline2.Layer = LayerBoden.Name
                    Tmpline9.Layer = LayerBoden.Name
                    Tmpline1.Layer = LayerBoden.Name
                End If

                ' The Verd = False path uses Tmpline17/18 for the cross line at Tmppt5, and the
                ' Verd path uses Tmpline5/13. Both go to LayerVerdeckt only in mode 0.
                If verd = False Then

                    If MdlGrpOnOff = 0 Then
                        Tmpline4 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL2, Ptu2_pol_u)
                        Tmpline12 = Tmpline4.Mirror(Pt1, Pt2)
                        Tmpline4.Layer = LayerVerdeckt.Name
                        Tmpline12.Layer = LayerVerdeckt.Name
                    End If


                    Tmpline17 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt5, Common.AcDoc.Utility.PolarPoint(Tmppt5, W - PI / 2, Matrix(13) / 2))
                    Tmpline18 = Tmpline17.Mirror(Pt1, Pt2)

                    Select Case MdlGrpOnOff
                        Case 0
                            Tmpline17.Layer = LayerVerdeckt.Name
                            Tmpline18.Layer = LayerVerdeckt.Name
                        Case Else
                            Tmpline17.Layer = LayerBoden.Name
                            Tmpline18.Layer = LayerBoden.Name
                    End Select
                Else
                    ' As above, the hidden envelope leaves out these lines. The line from FussL2
                    ' to Ptu2_pol_u is added only in mode 0.
                    If Not (Ueberstand < 0) Then
                        If MdlGrpOnOff = 0 Then
                            Tmpline4 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(FussL2, Ptu2_pol_u)
                            Tmpline12 = Tmpline4.Mirror(Pt1, Pt2)
                            Tmpline4.Layer = LayerVerdeckt.Name
                            Tmpline12.Layer = LayerVerdeckt.Name
                        End If


                        Tmpline5 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt5, Common.AcDoc.Utility.PolarPoint(Tmppt5, W - PI / 2, Matrix(13) / 2))
                        Tmpline13 = Tmpline5.Mirror(Pt1, Pt2)

                        Select Case MdlGrpOnOff
                            Case 0
                                Tmpline5.Layer = LayerVerdeckt.Name
                                Tmpline13.Layer = LayerVerdeckt.Name
                            Case Else
                                Tmpline5.Layer = LayerBoden.Name
                                Tmpline13.Layer = LayerBoden.Name
                        End Select
                    End If

                End If

                Tmpline6 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt4, FussL)
                Tmpline14 = Tmpline6.Mirror(Pt1, Pt2)
                Tmpline6.Layer = LayerBoden.Name
                Tmpline14.Layer = LayerBoden.Name

                ' The shank line starts at Tmppt9, not Tmppt1, so it meets the 45° line drawn next
                ' at the head.
                Tmpline7 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt9, Tmppt4)
                Tmpline15 = Tmpline7.Mirror(Pt1, Pt2)

                Tmpline19 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(Tmppt9, Common.AcDoc.Utility.PolarPoint(pt1_pol, W + PI / 2, 0.476 * Matrix(17) / 2))
                Tmpline20 = Tmpline19.Mirror(Pt1, Pt2)

                If verd Then
                    Tmpline7.Layer = LayerBoden.Name
                    Tmpline15.Layer = LayerBoden.Name
                    Tmpline19.Layer = LayerBoden.Name
                    Tmpline20.Layer = LayerBoden.Name
                Else
                    Tmpline7.Layer = LayerMitte.Name
                    Tmpline15.Layer = LayerMitte.Name
                    Tmpline19.Layer = LayerMitte.Name
                    Tmpline20.Layer = LayerMitte.Name
                End If

                ' The core line is drawn only when Verd is False. In the envelope case ptm_pol_u
                ' was moved to Ptu2_pol_u, so this line then ends at the tip.
                If verd = False Then
                    Tmpline8 = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(pt1_pol_u, ptm_pol_u)
                    Tmpline16 = Tmpline8.Mirror(Pt1, Pt2)

                    Tmpline8.Layer = LayerVerdeckt.Name
                    Tmpline16.Layer = LayerVerdeckt.Name
                End If
        End Select

        ' New entities take the document's active layer. Setting it here decides the layer of the
        ' head blocks inserted next, because they get no explicit Layer.
        If verd Then
            Common.AcDoc.ActiveLayer = LayerBoden
        Else
            Common.AcDoc.ActiveLayer = LayerMitte
        End If

        ' The head block is chosen by the exact trimmed DIN text. A text that matches none of
        ' these cases inserts no head drawing. Some standards add extra parts, and the active
        ' layer is switched between those inserts.
        Select Case putzstr
            Case "DIN 7991"
                tmpbname = Blocksource & "DIN 7991.dwg"
                ' Each head drawing file is inserted at pt1_pol and rotated by W. It is scaled by
                ' Matrix(18) along the axis and by Matrix(17) across it.
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))
                Common.AcDoc.ActiveLayer = LayerBoden

                tmpbname = Blocksource & "DIN 7991 6kt.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))

            Case "DIN 963 A"
                tmpbname = Blocksource & "DIN 963 A.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))

            Case "DIN 964 A"
                tmpbname = Blocksource & "DIN 964 A.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))

            Case "DIN 965 A"
                tmpbname = Blocksource & "DIN 965 A.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))
                Common.AcDoc.ActiveLayer = LayerBoden
                tmpbname = Blocksource & "DIN 965 A Gew.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))

            Case "DIN 966 A"
                tmpbname = Blocksource & "DIN 966 A.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))
                Common.AcDoc.ActiveLayer = LayerBoden
                tmpbname = Blocksource & "DIN 966 A Gew.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))
                Common.AcDoc.ActiveLayer = LayerMitte
                tmpbname = Blocksource & "DIN 966 A Linse.dwg"
                TmpHead = Common.AcDoc.Blocks.Item(Schraubenblock.Name).InsertBlock((pt1_pol), tmpbname, (Matrix(18)), (Matrix(17)), 1, (W))

        End Select

        ' The axis line is drawn inside the block and put on the layer returned for "Ce".
        Achslinie = Common.AcDoc.Blocks.Item(Schraubenblock.Name).AddLine(PtAchse, Common.AcDoc.Utility.PolarPoint(Pt1, W, Matrix(14) + 3))
        Achslinie.Layer = LayerSchraube.name

        ' The attributes are assigned after all geometry is in the block and before the block
        ' reference is inserted.
        Attribute_Zuweisen(HeadSetSet, Schraubenblock)


        ' SchraubeBlock keeps the single model-space reference to the finished block.
        SchraubeBlock = Common.AcDoc.ModelSpace.InsertBlock((Pt1_tmp), (Schraubenblock.Name), 1, 1, 1, 0)

' Normal completion also falls through to this label. Err.Number is then 0, and the function exits
' without a message.
ErrorHandler:
        Select Case Err.Number
            Case 0
                Exit Function
        End Select

        ' A failure is reported with its number and text in a modal message box, and then cleared.
        ' Whatever was created before the error is left in place.
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner & " - Senkmetrisch")
        Err.Clear()

    End Function

End Class
