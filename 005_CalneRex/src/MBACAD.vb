' Picks a left and a right profile entity and writes their extents, layer, block names and entity
' id into one shared GlasParameter, which both pick functions return. Run the left pick before any
' drawing helper, since DrawFalz takes its layer from the Material value that only the left pick
' sets. Both picks overwrite ObjectId, so it holds whichever entity was picked last. The private
' helpers each draw one closed four-corner polyline, sized from a start point and DefTAB values.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Public Class MBACAD
    Dim DefTAB As GlasParameter 'TELVOVAN Auftrag
    Dim Punkt1(2) As Double
    Dim Punkt2(2) As Double
    Dim P1(2) As Double
    Dim P2(2) As Double
    Dim DefultPoint(2) As Double 'Startpunkt
    Dim txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
    Dim txProfileRight As String = "Rechtes Profil wählen :"
    Dim txProfileLeft As String = "Linkes Profil wählen :"
    Dim txFirstPoint1 As String = "1 Punkt: "
    Dim txFirstPoint2 As String = "2 Punkt: "
    Dim txWrongLayer As String = "Ist nicht ein Original Profil CALDATEC-TELVOVAN Layer!"
    Dim txNoObject As String = "Kein Objekt gewählt"

    Private Sub AcadInit()
    End Sub

    ''' <summary>
    ''' Replaces the shared parameter object, so values written by earlier picks stay on the old
    ''' object and are not carried over.
    ''' </summary>
    Public Function SetFalz(obj As GlasParameter)
        DefTAB = obj
    End Function

    Public Function AuswahlProfilLinks() As GlasParameter
        Dim Entity As Entity = Nothing
        Dim eb As Extents3d
        Dim npt As New Point3d
        Dim nt As New Point3d
        Dim Io(2) As Double

        Try
            Entity = basCADComDotNET.GetEntity(txProfileLeft)
        Catch ex As Exception
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        End Try
        ' A failed pick already returned Nothing above; an empty pick ends here and returns Nothing.
        If Entity Is Nothing Then
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        Else
            eb = Entity.GeometricExtents
            nt = eb.MinPoint
            npt = eb.MaxPoint
            DefTAB.Material = Entity.Layer
            ' CInt rounds to the nearest whole number, with halves going to the even neighbour, so
            ' a box from Y 10 to Y 77.6 gives a height of 68.
            DefTAB.GesamtProfilHoehe = CInt(npt.Coordinate(1) - nt.Coordinate(1))
            ' The sum cancels to the box's maximum X: min 100 and max 160 give 160. Point1 is
            ' therefore the lower-right corner of the left profile's box.
            Io(0) = nt.Coordinate(0) + (npt.Coordinate(0) - nt.Coordinate(0))
            Io(1) = nt.Coordinate(1)
            Io(2) = nt.Coordinate(2)
            ' Io is a new local array on each call, so Point1 keeps this pick's coordinates even
            ' after a later pick.
            DefTAB.Point1 = Io
            DefTAB.ProfilNummerLinks = basCADComDotNET.GetBlockNameEntity(Entity)
            DefTAB.ObjectId = Entity.Id
            basCADComDotNET.Highlight(Entity, False)
            Return DefTAB
        End If

    End Function

    Public Function AuswahlProfilRechts() As GlasParameter
        Dim Entity As Entity = Nothing
        Dim eb As Extents3d
        Dim npt As New Point3d
        Dim nt As New Point3d
        Dim Io(2) As Double
        Try
            Entity = basCADComDotNET.GetEntity(txProfileRight)
        Catch ex As Exception
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        End Try

        If Entity Is Nothing Then
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        Else
            eb = Entity.GeometricExtents
            nt = eb.MinPoint
            npt = eb.MaxPoint
            ' Point2 is the lower-left corner of the right profile's box, which mirrors the
            ' lower-right corner taken for Point1.
            Io(0) = nt.Coordinate(0)
            Io(1) = nt.Coordinate(1)
            Io(2) = nt.Coordinate(2)
            DefTAB.Point2 = Io
            DefTAB.ProfilNummerRechts = basCADComDotNET.GetBlockNameEntity(Entity)
            DefTAB.ObjectId = Entity.Id
            basCADComDotNET.Highlight(Entity, False)
            Return DefTAB
        End If

    End Function
    ''' <summary>
    ''' The flat array holds X, Y, Z for four corners in turn. The rectangle grows rightward and
    ''' upward: start (0,0,0), Einstand 10 on each side, Lenge 500 and thickness 24 give (0,0),
    ''' (520,0), (520,24), (0,24).
    ''' </summary>
    Private Sub DrawGlas(ByVal FirstPunkt As Double(), ByVal Lenge As Double, ByVal GlasDicke As Double)
        Dim IeckenCAD(11) As Double
        IeckenCAD(0) = FirstPunkt(0)
        IeckenCAD(1) = FirstPunkt(1)
        IeckenCAD(2) = FirstPunkt(2)
        IeckenCAD(3) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
        IeckenCAD(4) = FirstPunkt(1)
        IeckenCAD(5) = FirstPunkt(2)
        IeckenCAD(6) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
        IeckenCAD(7) = FirstPunkt(1) + GlasDicke
        IeckenCAD(8) = FirstPunkt(2)
        IeckenCAD(9) = FirstPunkt(0)
        IeckenCAD(10) = FirstPunkt(1) + GlasDicke
        IeckenCAD(11) = FirstPunkt(2)
        basCADComDotNET.DrawLWPolyline(IeckenCAD, True, "GL_CONT")

    End Sub

    ''' <summary>
    ''' The rectangle is FalzLB wide and hangs Tiefe downward from the start point. It goes on the
    ''' layer of the left-picked profile.
    ''' </summary>
    Private Sub DrawFalz(ByVal FirstPunkt As Double(), ByVal Tiefe As Double)
        Dim IeckenCAD(11) As Double
        IeckenCAD(0) = FirstPunkt(0)
        IeckenCAD(1) = FirstPunkt(1)
        IeckenCAD(2) = FirstPunkt(2)
        IeckenCAD(3) = FirstPunkt(0) + (DefTAB.FalzLB)
        IeckenCAD(4) = FirstPunkt(1)
        IeckenCAD(5) = FirstPunkt(2)
        IeckenCAD(6) = FirstPunkt(0) + (DefTAB.FalzLB)
        IeckenCAD(7) = FirstPunkt(1) - Tiefe
        IeckenCAD(8) = FirstPunkt(2)
        IeckenCAD(9) = FirstPunkt(0)
        IeckenCAD(10) = FirstPunkt(1) - Tiefe
        IeckenCAD(11) = FirstPunkt(2)
        basCADComDotNET.DrawLWPolyline(IeckenCAD, True, DefTAB.Material)

    End Sub

    ''' <summary>
    ''' The width is fixed at 13 units, not read from DefTAB. The height Luft runs downward and the
    ''' shape goes on the AL_CONT layer.
    ''' </summary>
    Private Sub DrawDichtRahmen(ByVal FirstPunkt As Double(), ByVal Luft As Double)
        Dim IeckenCAD(11) As Double
        IeckenCAD(0) = FirstPunkt(0)
        IeckenCAD(1) = FirstPunkt(1)
        IeckenCAD(2) = FirstPunkt(2)
        IeckenCAD(3) = FirstPunkt(0) + (13)
        IeckenCAD(4) = FirstPunkt(1)
        IeckenCAD(5) = FirstPunkt(2)
        IeckenCAD(6) = FirstPunkt(0) + 13
        IeckenCAD(7) = FirstPunkt(1) - Luft
        IeckenCAD(8) = FirstPunkt(2)
        IeckenCAD(9) = FirstPunkt(0)
        IeckenCAD(10) = FirstPunkt(1) - Luft
        IeckenCAD(11) = FirstPunkt(2)
        basCADComDotNET.DrawLWPolyline(IeckenCAD, True, "AL_CONT")
    End Sub

    Public Sub ZeichnungRegen()

    End Sub

    Public Sub Redo()
        ' storno Befehl ausführen
        If Not Acad Is Nothing Then
            Dim MyDoc As ZWCAD.ZcadDocument = Acad.ActiveDocument
            ' The trailing carriage return submits the command, which steps back the last two
            ' operations.
            MyDoc.SendCommand("_.undo 2" & vbCr)
        End If
    End Sub

    ''' <summary>
    ''' The object is created here, so the pick functions can write to DefTAB even if SetFalz is
    ''' never called.
    ''' </summary>
    Public Sub New()
        DefTAB = New GlasParameter
    End Sub

End Class
