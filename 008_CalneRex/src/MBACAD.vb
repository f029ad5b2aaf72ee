' Lets the user pick a left and a right profile entity in the active drawing and records each
' one's bounding-box corner, layer and block name in a single shared GlasParameter held in DefTAB.
' Both pick methods write into and return that same object, so calling the left and then the right
' pick on one instance gathers both sides. SetFalz swaps in a caller-supplied parameter set, which
' later picks then fill. The private drawing helpers each build a closed four-corner polyline from
' a start point, using sizes taken from DefTAB or passed in as arguments.
Imports CALDATEC.ANT_TransformationGrx
Imports CALDATEC.ANT_TransformationGrx.basCADComDotNET

Public Class MBACAD
    ''' <summary>
    ''' Shared state for every method here: the pick methods fill it, and the drawing helpers read
    ''' EinstandLinks, EinstandRechts, FalzLB and Material from it.
    ''' </summary>
    Dim DefTAB As GlasParameter
    Dim Punkt1(2) As Double
    Dim Punkt2(2) As Double
    Dim P1(2) As Double
    Dim P2(2) As Double
    Dim DefultPoint(2) As Double
    Dim txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
    Dim txProfileRight As String = "Rechtes Profil wählen :" 'TewChOld
    Dim txProfileLeft As String = "Linkes Profil wählen :" 'TewChOld
    Dim txFirstPoint1 As String = "1 Punkt: " 'TewChOld
    Dim txFirstPoint2 As String = "2 Punkt: " 'TewChOld
    Dim txWrongLayer As String = "Ist nicht ein Original Profil CALDATEC-TELVOVAN Layer!" 'TewChOld
    Dim txNoObject As String = "Kein Objekt gewählt" 'TewChOld

    Private Sub AcadInit()

    End Sub

    ''' <summary>
    ''' Later picks and drawings read and write the object passed in, not the one created in New.
    ''' </summary>
    Public Function SetFalz(ByVal obj As GlasParameter)
        DefTAB = obj
    End Function
    Sub New()
        DefTAB = New GlasParameter()
    End Sub


    ''' <summary>
    ''' Reads the picked entity's geometric extents and stores its layer as Material, its rounded
    ''' height, its lower-right corner as Point1 and its block name as ProfilNummerLinks.
    ''' </summary>
    Public Function AuswahlProfilLinks() As GlasParameter

        Dim objId As GrxCAD.DatabaseServices.ObjectId = Nothing
        Dim objEnt As GrxCAD.DatabaseServices.Entity = Nothing
        Dim extMin As GrxCAD.Geometry.Point3d = Nothing
        Dim extMax As GrxCAD.Geometry.Point3d = Nothing
        Dim Punkt1(2) As Double
        Try
            ' A failed or cancelled pick raises a GrxCAD exception, which is shown as a message
            ' and turned into a Nothing result.
            objId = CALDATEC.ANT_TransformationGrx.basCADComDotNET.GetEntity("Linkes Profil wählen: ")
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        End Try

        Dim doc As GrxCAD.ApplicationServices.Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing
        ' The transaction is disposed by Using and never committed, because the entity is only
        ' opened for reading and highlighted.
        Dim tr As GrxCAD.DatabaseServices.Transaction = doc.Database.TransactionManager.StartTransaction
        Using tr
            objEnt = DirectCast(tr.GetObject(objId, GrxCAD.DatabaseServices.OpenMode.ForRead), GrxCAD.DatabaseServices.Entity)
            If objEnt Is Nothing Then
                MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
                Return Nothing
            End If
            Dim exts As GrxCAD.DatabaseServices.Extents3d = objEnt.GeometricExtents
            extMin = exts.MinPoint
            extMax = exts.MaxPoint
            DefTAB.Material = objEnt.Layer
            ' CInt rounds to the nearest integer with halves going to even, so heights of 72.5 and
            ' 73.5 both become 74.
            DefTAB.GesamtProfilHoehe = CInt(extMax.Coordinate(1) - extMin.Coordinate(1))
            ' The sum reduces to the maximum x. For example, extents from x 100 to 160 give 160,
            ' the right edge of the left profile.
            Punkt1(0) = extMin.Coordinate(0) + (extMax.Coordinate(0) - extMin.Coordinate(0))
            Punkt1(1) = extMin.Coordinate(1)
            Punkt1(2) = extMin.Coordinate(2)

            DefTAB.Point1 = Punkt1
            DefTAB.ProfilNummerLinks = GetBlockNameEntity(objEnt)
            ' Each pick overwrites this field, so it holds the entity picked last.
            DefTAB.ObjectId = objEnt.Id
            objEnt.Highlight()
        End Using
        Return DefTAB

    End Function

    ''' <summary>
    ''' Same flow as the left pick, but it stores the lower-left corner as Point2. With a left
    ''' profile spanning x 100 to 160 and a right one spanning x 400 to 460, Point1.x is 160 and
    ''' Point2.x is 400, which leaves a 240-unit gap between the profiles.
    ''' </summary>
    Public Function AuswahlProfilRechts() As GlasParameter

        Dim objId As GrxCAD.DatabaseServices.ObjectId = Nothing
        Dim objEnt As GrxCAD.DatabaseServices.Entity = Nothing
        Dim extMin As GrxCAD.Geometry.Point3d = Nothing
        Dim extMax As GrxCAD.Geometry.Point3d = Nothing
        Dim Punkt1(2) As Double
        Try
            objId = CALDATEC.ANT_TransformationGrx.basCADComDotNET.GetEntity("Rechtes Profil wählen: ")
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
            Return Nothing
        End Try

        Dim doc As GrxCAD.ApplicationServices.Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing
        Dim tr As GrxCAD.DatabaseServices.Transaction = doc.Database.TransactionManager.StartTransaction
        Using tr
            objEnt = DirectCast(tr.GetObject(objId, GrxCAD.DatabaseServices.OpenMode.ForRead), GrxCAD.DatabaseServices.Entity)
            If objEnt Is Nothing Then
                MsgBox(txNoObject, MsgBoxStyle.SystemModal, txGlazeProg)
                Return Nothing
            End If
            Dim exts As GrxCAD.DatabaseServices.Extents3d = objEnt.GeometricExtents
            extMin = exts.MinPoint
            extMax = exts.MaxPoint
            Punkt1(0) = extMin.Coordinate(0)
            Punkt1(1) = extMin.Coordinate(1)
            Punkt1(2) = extMin.Coordinate(2)
            DefTAB.Point2 = Punkt1
            DefTAB.ProfilNummerRechts = GetBlockNameEntity(objEnt)
            DefTAB.ObjectId = objEnt.Id
            objEnt.Highlight()

        End Using
        Return DefTAB

    End Function

    Private Sub DrawGlas(ByVal FirstPunkt As Double(), ByVal Lenge As Double, ByVal GlasDicke As Double)

        ' Twelve doubles hold four x,y,z points one after another; the True flag on the polyline
        ' closes the last point back to the first.
        Dim Punkte(11) As Double

        Punkte(0) = FirstPunkt(0)
        Punkte(1) = FirstPunkt(1)
        Punkte(2) = FirstPunkt(2)

        '1. Punkt
        Punkte(3) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
        Punkte(4) = FirstPunkt(1)
        Punkte(5) = FirstPunkt(2)
        '2 Punkt
        Punkte(6) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
        ' The glass rectangle grows upward from the start point by the thickness, while the rebate
        ' and seal rectangles below grow downward.
        Punkte(7) = FirstPunkt(1) + GlasDicke
        Punkte(8) = FirstPunkt(2)

        '3 Punkt
        Punkte(9) = FirstPunkt(0)
        Punkte(10) = FirstPunkt(1) + GlasDicke
        Punkte(11) = FirstPunkt(2)
        'Zeichnungsbefehle

        Dim gamma As String = "GL_CONT"
        basCADComDotNET.DrawLWPolyline(Punkte, True, gamma)

    End Sub

    Private Sub DrawFalz(ByVal FirstPunkt As Double(), ByVal Tiefe As Double)

        Dim Punkte(11) As Double

        Punkte(0) = FirstPunkt(0)
        Punkte(1) = FirstPunkt(1)
        Punkte(2) = FirstPunkt(2)

        '1. Punkt
        Punkte(3) = FirstPunkt(0) + DefTAB.FalzLB
        Punkte(4) = FirstPunkt(1)
        Punkte(5) = FirstPunkt(2)

        '2 Punkt
        Punkte(6) = FirstPunkt(0) + DefTAB.FalzLB
        Punkte(7) = FirstPunkt(1) - Tiefe
        Punkte(8) = FirstPunkt(2)

        '3 Punkt
        Punkte(9) = FirstPunkt(0)
        Punkte(10) = FirstPunkt(1) - Tiefe
        Punkte(11) = FirstPunkt(2)
        'Zeichnungsbefehle
        basCADComDotNET.DrawLWPolyline(Punkte, True, DefTAB.Material)

    End Sub

    Private Sub DrawDichtRahmen(ByVal FirstPunkt As Double(), ByVal Luft As Double)

        Dim Punkte(11) As Double

        Punkte(0) = FirstPunkt(0)
        Punkte(1) = FirstPunkt(1)
        Punkte(2) = FirstPunkt(2)

        '1. Punkt
        Punkte(3) = FirstPunkt(0) + 13
        Punkte(4) = FirstPunkt(1)
        Punkte(5) = FirstPunkt(2)

        '2 Punkt
        Punkte(6) = FirstPunkt(0) + 13
        Punkte(7) = FirstPunkt(1) - (Luft)
        Punkte(8) = FirstPunkt(2)

        '3 Punkt
        Punkte(9) = FirstPunkt(0)
        Punkte(10) = FirstPunkt(1) - (Luft)
        Punkte(11) = FirstPunkt(2)
        'Zeichnungsbefehle
        basCADComDotNET.DrawLWPolyline(Punkte, True, "AL_CONT")

    End Sub
    Public Sub ZeichnungRegen()

    End Sub

    Public Sub Redo()
        ' Sends two undo steps through the command line, and vbCr submits the command.
        SendCommand("_.undo 2" & vbCr)
    End Sub
End Class
