Imports ZwSoft.ZwCAD.Geometry

''' <summary>
''' The stair palette (MBA_Stairs / STAIRS), used by MBACommands (New, cev, Dock)
''' and basInit (DwgChanged, RestoreMe, Enabled), over 008's clsStairCalc, the stair maths: from the
''' floor height, the number of risers (default: floor height / 175 rounded), the going (default
''' by the step rule 2h + g = 630) and the slab thickness it computes rise, going, step measure,
''' pitch and run, and draws the flight in side view at a picked start point towards a picked
''' direction: the steps as one closed polyline with the slab underneath. Like the other drawing
''' tools (basFu) the flight becomes a group "TR&lt;USERI1&gt;_&lt;time&gt;" with a telvovan_def2
''' label block whose NAME is the group name, so the object explorer lists it as stairs
''' ("TR").
''' </summary>
Public Class clsStair1

    Public RestoreMe As Boolean = False
    Public WithEvents cev As CADEvents
    Public Event DwgChanged()

    ' Result of the last calculation.
    Private FloorHeight As Double = 0
    Private Risers As Integer = 0
    Private Rise As Double = 0
    Private Going As Double = 0
    Private SlabThickness As Double = 0
    Private Pitch As Double = 0

    'Language
    Dim txTitle As String = "CALDATEC - Treppen"
    Dim txInvalidInput As String = "Bitte gültige Werte eingeben (Zahlen grösser 0)"
    Dim txStartPoint As String = "Startpunkt der Treppe (Antritt): "
    Dim txDirection As String = "Laufrichtung: "
    Dim txAcadNotLoaded As String = "ZWCAD ist nicht geladen"
    Dim txStair As String = "Treppe"
    Dim txRisers As String = "Stg."

    Private Sub cev_DrawingChanged(ByVal sender As Object, ByVal e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) Handles cev.DrawingChanged
        RaiseEvent DwgChanged()
    End Sub

#Region "Calculation"
    Private Shared Function ReadValue(ByVal Box As TextBox, ByRef Value As Double) As Boolean
        Dim s As String = Box.Text.Trim.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) _
                                        .Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Return Double.TryParse(s, Value) AndAlso Value > 0
    End Function

    ''' <summary>
    ''' Reads the inputs, fills in the defaults for an empty number of risers or going and shows
    ''' the results. False (with the message) when a value is missing or not a positive number.
    ''' </summary>
    Public Function Calculate() As Boolean
        Dim n As Double = 0
        If Not ReadValue(TextBoxHeight, FloorHeight) Or Not ReadValue(TextBoxThickness, SlabThickness) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        If TextBoxRisers.Text.Trim = "" Then
            n = Math.Max(1, Math.Round(FloorHeight / 175.0))
            TextBoxRisers.Text = n.ToString
        ElseIf Not ReadValue(TextBoxRisers, n) Or n <> Math.Floor(n) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        Risers = CInt(n)
        Rise = FloorHeight / Risers
        If TextBoxGoing.Text.Trim = "" Then
            Going = Math.Round(630.0 - 2 * Rise, 1)
            TextBoxGoing.Text = Going.ToString
        End If
        If Not ReadValue(TextBoxGoing, Going) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        Pitch = Math.Atan2(Rise, Going)

        LabelRiseValue.Text = Math.Round(Rise, 2).ToString
        LabelGoingValue.Text = Math.Round(Going, 2).ToString
        LabelStepValue.Text = Math.Round(2 * Rise + Going, 1).ToString
        LabelPitchValue.Text = Math.Round(Pitch * 180 / Math.PI, 2).ToString & "°"
        LabelRunValue.Text = Math.Round((Risers - 1) * Going, 1).ToString
        Return True
    End Function

    ''' <summary>
    ''' Outline of the flight in its own plane: x along the run from the first riser, y up from
    ''' the lower floor. The steps go up riser by riser (the last riser reaches the upper floor),
    ''' then the upper floor edge runs to where the slab's underside meets it; the underside runs
    ''' parallel to the nosing line at the slab thickness down to the lower floor, or to the
    ''' first riser when it would meet the floor in front of it.
    ''' </summary>
    Public Function Outline() As List(Of Point2d)
        Dim Pts As New List(Of Point2d)
        Dim P As New Point2d(0, 0)
        Pts.Add(P)
        For i As Integer = 1 To Risers
            P = clsStairCalc.Mba2D(P, Math.PI / 2, Rise)
            Pts.Add(P)
            If i < Risers Then
                P = clsStairCalc.Mba2D(P, 0, Going)
                Pts.Add(P)
            End If
        Next
        ' Vertical distance of the underside below the nosing line.
        Dim Drop As Double = SlabThickness / Math.Cos(Pitch)
        ' Underside: y = Rise - Drop + x * tan(Pitch); at the upper floor it reaches y = FloorHeight.
        Dim xTop As Double = (FloorHeight - Rise + Drop) / Math.Tan(Pitch)
        Pts.Add(New Point2d(xTop, FloorHeight))
        Dim xBottom As Double = (Drop - Rise) / Math.Tan(Pitch)
        If xBottom > 0 Then
            Pts.Add(New Point2d(xBottom, 0))
        Else
            Pts.Add(New Point2d(0, clsStairCalc.Mba3Dy(Rise - Drop, Pitch, 0)))
        End If
        Return Pts
    End Function
#End Region

#Region "Drawing"
    Private Sub ButtonCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalc.Click
        Calculate()
    End Sub

    Private Sub ButtonDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDraw.Click
        If Not Calculate() Then Exit Sub
        Dim MyDoc As ZWCAD.ZcadDocument
        Try
            Dim MyApp As ZWCAD.ZcadApplication = GetObject(, "ZWCAD+.Application")
            MyDoc = MyApp.ActiveDocument
        Catch ex As Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txTitle)
            Exit Sub
        End Try

        Dim P0 As Object = Nothing
        Dim P1 As Object = Nothing
        Try
            AcadActivate()
            P0 = MyDoc.Utility.GetPoint(, txStartPoint)
            If P0 Is Nothing Then Exit Sub
            P1 = MyDoc.Utility.GetPoint(P0, txDirection)
        Catch ex As Exception
            Exit Sub
        End Try
        If P1 Is Nothing Then Exit Sub

        DrawStair(MyDoc, clsStairCalc.MbaPointConv(P0), clsStairCalc.MbaPointConv(P1))
    End Sub

    ''' <summary>
    ''' Draws the flight computed last, starting at Start and running towards Direction (the
    ''' flight stands in the XY plane, its rise along the left normal of the run direction).
    ''' </summary>
    Public Sub DrawStair(ByVal MyDoc As ZWCAD.ZcadDocument, ByVal Start As Point3d, ByVal Direction As Point3d)
        Dim Origin As Point2d = clsStairCalc.Mba2DPointConv(Start)
        Dim Run As Vector3d = clsStairCalc.MbaVector3d(Start, Direction)
        ' A direction point on the start point runs along the X axis.
        Dim Angle As Double = Math.Atan2(Run.Y, Run.X)

        Dim Pts As List(Of Point2d) = Outline()
        Dim Coords((Pts.Count * 2) - 1) As Double
        For i As Integer = 0 To Pts.Count - 1
            ' Along the run, then up at right angles to it.
            Dim W As Point2d = clsStairCalc.Mba2D(clsStairCalc.Mba2D(Origin, Angle, Pts(i).X), Angle + Math.PI / 2, Pts(i).Y)
            Coords(i * 2) = W.X
            Coords(i * 2 + 1) = W.Y
        Next

        Dim Flight As ZWCAD.ZcadLWPolyline = MyDoc.ModelSpace.AddLightWeightPolyline(Coords)
        Flight.Closed = True
        Flight.Update()

        ' Group and label block, as the other drawing tools make them.
        Dim Counter As Object = MyDoc.GetVariable("USERI1")
        MyDoc.SetVariable("USERI1", Counter + 1)
        Dim Grp As ZWCAD.ZcadGroup = MyDoc.Groups.Add("TR" & Counter & "_" & Format(Now, "yyMMddHHmmss"))
        Dim Items(0) As ZWCAD.ZcadEntity
        Items(0) = Flight
        Grp.AppendItems(Items)
        Try
            Dim Ins() As Double = {Start.X, Start.Y, Start.Z}
            Dim Label As ZWCAD.ZcadBlockReference = MyDoc.ModelSpace.InsertBlock(Ins, "telvovan_def2.dwg", 1, 1, 1, 0)
            Dim Atts As Object = Label.GetAttributes
            For i As Integer = 0 To Atts.Length - 1
                Select Case CStr(Atts(i).TagString)
                    Case "PRF"
                        Atts(i).TextString = txStair & " " & Risers & " " & txRisers & " " & Math.Round(Rise, 1) & "/" & Math.Round(Going, 1)
                    Case "MAT"
                        Atts(i).TextString = Flight.Layer
                    Case "NAME"
                        Atts(i).TextString = Grp.Name
                End Select
            Next
            If CheckLayer("TELVOVAN_DEF", MyDoc, False) Then Label.Layer = "TELVOVAN_DEF"
            Items(0) = Label
            Grp.AppendItems(Items)
        Catch ex As Exception
            ' Without the label drawing the flight stays a plain group.
        End Try
    End Sub
#End Region

End Class
