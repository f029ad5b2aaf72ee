' Lets the user pick a left and a right profile in the active Bricscad drawing and records each
' one's layer, block name, height and corner point in one shared GlasParameter. It also provides
' helpers that draw closed four-corner polylines for glass, rebate and seal outlines. Both picking
' methods write into the same DefTAB instance and return it, so the caller sees the results of
' both picks together. SetFalz can swap that instance for one built elsewhere. All drawing and
' picking goes through basCADComDotNET.
Imports Teigha
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices

Public Class MBACAD

  ''' <summary>
  ''' Shared parameter object that both selection methods fill and the drawing helpers read; SetFalz
  ''' replaces it.
  ''' </summary>
  Dim DefTAB As GlasParameter

  Private Punkt1(2) As Double
  Private Punkt2(2) As Double

  Private P1(2) As Double
  Private P2(2) As Double

  Private DefultPoint(2) As Double

  Private txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
  Private txProfileRight As String = "Rechtes Profil wählen :"
  Private txProfileLeft As String = "Linkes Profil wählen :"
  Private txFirstPoint1 As String = "1 Punkt: "
  Private txFirstPoint2 As String = "2 Punkt: "
  Private txWrongLayer As String = "Ist nicht ein Original Profil CALDATEC-TELVOVAN Layer!"

  Private txNoObject As String = "Kein Objekt gewählt"

  Public Sub New()
    DefTAB = New GlasParameter
  End Sub

  Private Sub AcadInit()
  End Sub

  ''' <summary>
  ''' Later picks and drawings read and write the caller's object instead of the one created in New.
  ''' </summary>
  Function SetFalz(ByVal obj As GlasParameter)
    DefTAB = obj
  End Function

  Public Function AuswahlProfilLinks() As GlasParameter

    Dim id As ObjectId = Nothing
    Dim acEnt As Entity = Nothing
    Dim Min As Geometry.Point3d = Nothing
    Dim Max As Geometry.Point3d = Nothing
    Dim Punkt(2) As Double

    Try
      ' If the pick throws, the no-object message is shown and Nothing is returned without
      ' touching DefTAB.
      id = basCADComDotNET.GetEntity(txProfileLeft)
    Catch ex As System.Exception
      MsgBox(txNoObject, vbSystemModal, txGlazeProg)
      Return Nothing
    End Try
    Dim mdi As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    If mdi Is Nothing Then
      Return Nothing
    End If

    Using trans As Transaction = mdi.Database.TransactionManager.StartTransaction()
      acEnt = trans.GetObject(id, OpenMode.ForRead)
      If acEnt Is Nothing Then
        MsgBox(txNoObject, vbSystemModal, txGlazeProg)
        Return Nothing
      End If
      Dim ext As Extents3d = acEnt.GeometricExtents
      Min = ext.MinPoint
      Max = ext.MaxPoint

      DefTAB.Material = acEnt.Layer

      ' Profile height is the bounding box height rounded to a whole number, e.g. Min.Y 20 and
      ' Max.Y 143.6 give 124.
      DefTAB.GesamtProfilHoehe = CInt(Max.Y - Min.Y)
      ' Min.X plus the width equals Max.X, so Point1 is the bottom right corner of the box, e.g.
      ' Min.X 100 and Max.X 160 give 160.
      Punkt(0) = Min.X + (Max.X - Min.X)
      Punkt(1) = Min.Y
      Punkt(2) = Min.Z
      ' Punkt is a new array on every call, so the right pick does not alter the values stored
      ' here.
      DefTAB.Point1 = Punkt

      DefTAB.ProfilNummerLinks = basCADComDotNET.GetBlockNameEntity(acEnt)
      ' AuswahlProfilRechts overwrites this field, so it holds the id of whichever profile was
      ' picked last.
      DefTAB.ObjectId = acEnt.Id
      acEnt.Highlight()
    End Using

    Return DefTAB

  End Function

  Public Function AuswahlProfilRechts() As GlasParameter

    Dim id As ObjectId = Nothing
    Dim acEnt As Entity = Nothing
    Dim Min As Geometry.Point3d = Nothing
    Dim Max As Geometry.Point3d = Nothing
    Dim Punkt(2) As Double

    Try
      id = basCADComDotNET.GetEntity(txProfileRight)
    Catch ex As System.Exception
      MsgBox(txNoObject, vbSystemModal, txGlazeProg)
      Return Nothing
    End Try
    Dim mdi As Bricscad.ApplicationServices.Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    If mdi Is Nothing Then
      Return Nothing
    End If

    Using trans As Transaction = mdi.Database.TransactionManager.StartTransaction()
      acEnt = trans.GetObject(id, OpenMode.ForRead)
      If acEnt Is Nothing Then
        MsgBox(txNoObject, vbSystemModal, txGlazeProg)
        Return Nothing
      End If
      Dim ext As Extents3d = acEnt.GeometricExtents
      Min = ext.MinPoint
      Max = ext.MaxPoint

      ' Point2 takes the bottom left corner of the right profile's box, mirroring the bottom right
      ' corner stored in Point1.
      Punkt(0) = Min.X
      Punkt(1) = Min.Y
      Punkt(2) = Min.Z
      DefTAB.Point2 = Punkt

      DefTAB.ProfilNummerRechts = basCADComDotNET.GetBlockNameEntity(acEnt)
      DefTAB.ObjectId = acEnt.Id
      acEnt.Highlight()

    End Using

    Return DefTAB

  End Function

  ''' <summary>
  ''' Draws the glass pane on layer GL_CONT; FirstPunkt must be indexable with at least three values
  ''' (X, Y, Z).
  ''' </summary>
  Private Sub DrawGlas(ByVal FirstPunkt As Object, ByVal Lenge As Double, ByVal GlasDicke As Double)

    ' Four XYZ vertices laid out one after another; DrawLWPolyline gets them flattened with the
    ' closing flag set.
    Dim Data(11) As Double

    Data(0) = FirstPunkt(0)
    Data(1) = FirstPunkt(1)
    Data(2) = FirstPunkt(2)

    ' Pane width adds both insets to the length, e.g. EinstandLinks 10, Lenge 500 and
    ' EinstandRechts 10 give 520; the height rises by GlasDicke.
    Data(3) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
    Data(4) = FirstPunkt(1)
    Data(5) = FirstPunkt(2)

    Data(6) = FirstPunkt(0) + (DefTAB.EinstandLinks + Lenge + DefTAB.EinstandRechts)
    Data(7) = FirstPunkt(1) + GlasDicke
    Data(8) = FirstPunkt(2)

    Data(9) = FirstPunkt(0)
    Data(10) = FirstPunkt(1) + GlasDicke
    Data(11) = FirstPunkt(2)

    basCADComDotNET.DrawLWPolyline(Data, True, "GL_CONT")

  End Sub

  ''' <summary>
  ''' Rebate outline FalzLB wide and Tiefe deep, hanging down from FirstPunkt, drawn on the layer
  ''' read from the left profile.
  ''' </summary>
  Private Sub DrawFalz(ByVal FirstPunkt As Object, ByVal Tiefe As Double)

    Dim Data(11) As Double

    Data(0) = FirstPunkt(0)
    Data(1) = FirstPunkt(1)
    Data(2) = FirstPunkt(2)

    Data(3) = FirstPunkt(0) + DefTAB.FalzLB
    Data(4) = FirstPunkt(1)
    Data(5) = FirstPunkt(2)

    Data(6) = FirstPunkt(0) + DefTAB.FalzLB
    Data(7) = FirstPunkt(1) - Tiefe
    Data(8) = FirstPunkt(2)

    Data(9) = FirstPunkt(0)
    Data(10) = FirstPunkt(1) - Tiefe
    Data(11) = FirstPunkt(2)

    basCADComDotNET.DrawLWPolyline(Data, True, DefTAB.Material)

  End Sub

  ''' <summary>
  ''' Seal frame rectangle with a fixed width of 13 and a height of Luft, drawn downward on layer
  ''' AL_CONT.
  ''' </summary>
  Private Sub DrawDichtRahmen(ByVal FirstPunkt As Object, ByVal Luft As Double)

    Dim Data(11) As Double

    Data(0) = FirstPunkt(0)
    Data(1) = FirstPunkt(1)
    Data(2) = FirstPunkt(2)

    Data(3) = FirstPunkt(0) + 13
    Data(4) = FirstPunkt(1)
    Data(5) = FirstPunkt(2)

    Data(6) = FirstPunkt(0) + 13
    Data(7) = FirstPunkt(1) - Luft
    Data(8) = FirstPunkt(2)

    Data(9) = FirstPunkt(0)
    Data(10) = FirstPunkt(1) - Luft
    Data(11) = FirstPunkt(2)

    basCADComDotNET.DrawLWPolyline(Data, True, "AL_CONT")

  End Sub

  Sub ZeichnungRegen()

  End Sub

  Sub Redo()
    ' Sends an undo of two steps to the command line.
    basCADComDotNET.SendCommand("_.undo 2" & vbCr)
  End Sub

End Class
