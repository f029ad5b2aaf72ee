' Draws a joint into the running ZWCAD drawing from points the user picks, as hatched closed
' polylines that are gathered into a named group with a labelled block. Main chooses a path by its
' Type. Types 0 and 1 attach through ACADINI, take three points in Eingabe and let Fuge1 derive a
' rhombus and a parallelogram from them. Type 2 runs Fuge4Punkt, which takes four points, draws
' one outline in Fuge and may add a cord area through AbfrageStopfschnur and Schnur. ACADINI sets
' the shared Acad and AcDoc, the later steps stop when Acad is Nothing, and the four-point path
' hands its entities to Fuge4Punkt through the fields Bo, Schraff1, S, Ha and check.
Imports ZWCAD
Imports ZWCAD.ZcadObject
Imports ZWCAD.ZcadHatch

Public Class basFu


    Public FuType As String
    Dim myDoc As ZcadDocument

     ''' <summary>
     ''' Holds the three picked points and the derived fourth point for the three-point path; each
     ''' member is a variant holding the coordinate array that GetPoint or PolarPoint returns.
     ''' </summary>
     Public Structure Punkte

         Public P1 As Object
         Public P2 As Object
         Public P3 As Object
         Public P4 As Object
     End Structure
    Dim mvarPoint1 As Object
    Dim mvarPoint2 As Object
    Dim mvarPoint3 As Object
    Dim mvarPoint4 As Object
    ''' <summary>
    ''' Set True only at the end of Schnur and reset by Fuge4Punkt, so the cord polyline S and its
    ''' hatch Ha are grouped only when they were drawn in the current run.
    ''' </summary>
    Public check As Boolean

    ''' <summary>
    ''' Bo and S are one-element arrays because AppendOuterLoop and AppendItems take arrays of
    ''' entities; Fuge fills Bo and Schnur fills S.
    ''' </summary>
    Public Bo(0) As ZcadPolyline
    Public Schraff1 As ZcadHatch
    Public S(0) As ZcadPolyline
    Public Ha As ZcadHatch
    Public PT As Punkte
    ''' <summary>
    ''' PT1 to PT4 are the picked points of the four-point path; Eingabe2 sets PT4 to Nothing when
    ''' input fails, and Fuge4Punkt tests for that.
    ''' </summary>
    Public PT4
    Public PT2
    Public PT1
    Public PT3
    ''' <summary>
    ''' Used to turn the radian angle from AngleFromXAxis into degrees for the bulge choice in
    ''' Fuge1.
    ''' </summary>
    Public Const PI As Double = 3.14159265358979


    Public g_lng_SuuplierID As Integer

    Public g_str_RegKey As String
    private txTemplateMissed as String = "Die Vorlagedatei ist nicht geladen!"
    private txAcadNotLoaded as String = "AutoCAD ist nicht geladen"
    Private txFistPoint As String = "1. Punkt:"
    Private txSecondPoint As String = "2. Punkt:"
    Private txThirdPoint As String = "3. Punkt:"
    Private txFourthPoint As String = "4. Punkt:"
    Private txJoin As String = "Dichtfuge"

    Private tx2Cord As String = "2. Punkt der Stopfschnur:"
    Private tx3Cord As String = "3. Punkt der Stopfschnur:"
    Private txWithCord As String = "Mit Stopfschnur [J/N] <J>"

    Public g_enum_UserStatus As User_Status
    Public Enum User_Status
        Single_Supplier = 0
        Multiple_Supplier = 1
        Not_Registered = 2
        Error_Renamed = 3
        Reseller_Not_Registered = 4
        Reseller_Registered = 5
    End Enum

    ''' <summary>
    ''' Concatenates the hexadecimal code of each character with no padding or separator, so "AB"
    ''' gives "4142", while a character with code 10 gives the single digit "A".
    ''' </summary>
    Public Function AsciiToHex(ByVal asciitext As String) As String

        Dim x, a, c, ss, cc As Object

        For x = 1 To Len(asciitext)
            c = Mid(asciitext, x, 1)
            cc = Asc(c)
            ss = ss & Hex(AscW(Chr(cc)))
        Next
        AsciiToHex = ss

    End Function


    ''' <summary>
    ''' Types 0 and 1 differ only in FuType, which Fuge1 reads: "" also bulges three further edges,
    ''' "1" bulges only the first rhombus edge. Type 2 does its own setup and returns early, and any
    ''' other value does nothing.
    ''' </summary>
    Public Sub Main(Optional ByVal Type As Integer = 0)

        Select Case Type
            Case 0

                FuType = ""
            Case 1

                FuType = "1"
            Case 2

                FuType = "2"
                Fuge4Punkt()
                Exit Sub

            Case Else
                Exit Sub

        End Select

        ACADINI()
        If Acad Is Nothing Then Exit Sub
        Eingabe()
        If Acad Is Nothing Then Exit Sub
        Fuge1()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Attaches to an already running ZWCAD instance rather than starting one; on failure it shows
    ''' a message and leaves Acad as Nothing for the callers to test.
    ''' </summary>
    Private Sub ACADINI()

        On Error Resume Next

        ' An AutoCAD object can be created in this way
        Acad = GetObject(, "ZWCAD+.Application")
        ' Check if the AutoCAD object is created
        If Err.Number <> 0 Then
            ' The AutoCAD object is not created
            MsgBox(txAcadNotLoaded, vbSystemModal,)
            Acad = Nothing
            Exit Sub
        End If

        AcDoc = Acad.ActiveDocument
        ' For this one error code the active document is regenerated and read again, and the error
        ' is cleared so later error tests do not see it.
        If Err.Number = -2147418111 Then

            Acad.ActiveDocument.Regen(ZcRegenType.zcActiveViewport)

            AcDoc = Acad.ActiveDocument
            Err.Clear()
        End If
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Fills PT.P1 to PT.P3 in world coordinates. Each later pick gets the previous point as its
    ''' base point, translated from world to UCS because GetPoint expects the base point in UCS, so
    ''' the rubber band starts at the last point under any UCS.
    ''' </summary>
    Private Sub Eingabe()

        On Error GoTo Einfügen_Err
        PT.P1 = AcDoc.Utility.GetPoint(Text:=txFistPoint)
        Dim P = AcDoc.Utility.TranslateCoordinates(PT.P1, ZcCoordinateSystem.zcWorld, _
                    ZcCoordinateSystem.zcUCS, 0)

        PT.P2 = AcDoc.Utility.GetPoint(P, txSecondPoint)
        P = AcDoc.Utility.TranslateCoordinates(PT.P2, ZcCoordinateSystem.zcWorld, _
                     ZcCoordinateSystem.zcUCS, 0)
        PT.P3 = AcDoc.Utility.GetPoint(P, txThirdPoint)
        P = AcDoc.Utility.TranslateCoordinates(PT.P3, ZcCoordinateSystem.zcWorld, _
                     ZcCoordinateSystem.zcUCS, 0)

Einfügen_Exit:
        Exit Sub

Einfügen_Err:
      Select case Err.Number
        ' These two codes resume at the statement after the failing one, so the remaining picks
        ' still run and a point whose pick failed keeps its earlier value.
        Case -2145320928, -2147024809
          Resume Next
      end select
        
      ' Ends the input with Acad cleared but shows no message, so Main stops before Fuge1 draws
      ' anything.
      If Err.Number = -2147352567 Then
            Acad = Nothing
            Err.Clear()
            Exit Sub
        End If
        ' Any other error is reported and also clears Acad, which stops Main in the same way.
        MsgBox(Err.Number & " " & Err.Description, vbSystemModal,)
        Acad = Nothing
        Err.Clear()
        Resume Einfügen_Exit

    End Sub

    Private Sub Eingabe2()

        On Error GoTo Eingabe2_Err
        ' A failed pick ends the input and leaves the fourth point unset.
        PT1 = AcDoc.Utility.GetPoint(Text:=txFistPoint)
        ' As in Eingabe, each pick after the first rubber-bands from the previous point translated
        ' to UCS.
        Dim P = AcDoc.Utility.TranslateCoordinates(PT1, ZcCoordinateSystem.zcWorld, _
                    ZcCoordinateSystem.zcUCS, 0)
        PT2 = AcDoc.Utility.GetPoint(P, txSecondPoint)
        P = AcDoc.Utility.TranslateCoordinates(PT2, ZcCoordinateSystem.zcWorld, _
                     ZcCoordinateSystem.zcUCS, 0)
        PT3 = AcDoc.Utility.GetPoint(P, txThirdPoint)
        P = AcDoc.Utility.TranslateCoordinates(PT3, ZcCoordinateSystem.zcWorld, _
                     ZcCoordinateSystem.zcUCS, 0)
        PT4 = AcDoc.Utility.GetPoint(P, txFourthPoint)
        Exit Sub

Eingabe2_Err:
        PT4 = Nothing
        Err.Clear()

    End Sub
''' <summary>
''' With L the distance P1–P2, Point4 lies L from P2 toward P3 and Point3 = Point4 + (P1 − P2), so
''' P1, P2, Point4 and Point3 form a rhombus of side L. P4 = P3 + (P1 − P2), so Point3, Point4, P3
''' and P4 form a parallelogram on the rhombus's far edge. Example: P1 (0,0), P2 (10,0) and P3
''' (10,30) give L 10, Point4 (10,10), Point3 (0,10) and P4 (0,30).
''' </summary>
Function Fuge1()

    On Error GoTo Fuge1_Err

    Dim Block As ZcadBlockReference
    Dim Attr()
    Dim I As Integer
    Dim curv(0) As ZcadPolyline
    Dim placev(0) As ZcadPolyline
    Dim tempar(11) As Double
    Dim temparr(11) As Double
    Dim Arc1(3) As ZcadArc
    Dim curv2 As ZcadLine

    Dim Group As ZcadGroup = Nothing
    Dim Ins

    Dim Schraff As ZcadHatch
    Dim Objekt(1) As ZcadObject
    Dim Schraff2 As ZcadHatch

    Dim CT
    Dim winkel As Double

    ' Vertices are x, y, z triples and every Z is written as 0, so the outlines lie in the world
    ' XY plane whatever elevation was picked.
    tempar(0) = PT.P1(0)
    tempar(1) = PT.P1(1)

    tempar(2) = 0

    tempar(3) = PT.P2(0)
    tempar(4) = PT.P2(1)
    tempar(5) = 0
    winkel = AcDoc.Utility.AngleFromXAxis(PT.P2, PT.P1)
    Dim Laenge As Double
    ' The length is measured with a temporary line that is deleted straight away.
    curv2 = AcDoc.ModelSpace.AddLine(PT.P1, PT.P2)
    Laenge = curv2.Length
    curv2.Delete()
    PT.P4 = AcDoc.Utility.PolarPoint(PT.P3, winkel, Laenge)
    Dim psp2 = AcDoc.Utility.TranslateCoordinates(PT.P2, ZcCoordinateSystem.zcWorld,
                                                  ZcCoordinateSystem.zcUCS, 0)
    Dim psp3 = AcDoc.Utility.TranslateCoordinates(PT.P3, ZcCoordinateSystem.zcWorld, _
                                                  ZcCoordinateSystem.zcUCS, 0)
    ' winkelU is the P2-to-P3 direction in UCS terms and orients the NET pattern along the joint;
    ' winkel2 is the same direction in world terms and drives the bulge choice.
    Dim winkelU = AcDoc.Utility.AngleFromXAxis(psp2, psp3)
    Dim winkel2 = AcDoc.Utility.AngleFromXAxis(PT.P2, PT.P3)
    Dim Point4 = AcDoc.Utility.PolarPoint(PT.P2, winkel2, Laenge)
    Dim Point3 = AcDoc.Utility.PolarPoint(Point4, winkel, Laenge)
    tempar(6) = Point4(0)
    tempar(7) = Point4(1)
    tempar(8) = 0
    tempar(9) = Point3(0)
    tempar(10) = Point3(1)
    tempar(11) = 0

    curv(0) = AcDoc.ModelSpace.AddPolyline(tempar)
    curv(0).Closed = True

    temparr(0) = Point3(0)
    temparr(1) = Point3(1)
    temparr(2) = 0

    temparr(3) = Point4(0)
    temparr(4) = Point4(1)
    temparr(5) = 0

    temparr(6) = PT.P3(0)
    temparr(7) = PT.P3(1)
    temparr(8) = 0
    temparr(9) = PT.P4(0)
    temparr(10) = PT.P4(1)
    temparr(11) = 0

    placev(0) = AcDoc.ModelSpace.AddPolyline(temparr)
    placev(0).Closed = True
    ' Layers are assigned only when CheckLayer returns True; otherwise the entities stay on the
    ' layer they were created on.
    If CheckLayer("PL_CONT", AcDoc, False) Then
        curv(0).Layer = "PL_CONT"
        placev(0).Layer = "PL_CONT"
    End If

    ' Select Case takes the first matching range, so exactly 90 falls in the first case and
    ' exactly 180 in the second. Within each range the comparison of P1 and P2 flips every sign.
    Dim winkelgrad As Double = 180 * (winkel2 / PI)

    Select Case winkelgrad

        Case 0 To 90
            If PT.P1(1) < PT.P2(1) Then
                curv(0).SetBulge(0, 0.2)
                ' The shared edge runs Point4 to Point3 in curv and Point3 to Point4 in placev;
                ' reversing the direction and negating the bulge gives the same arc, so both
                ' outlines and their hatches still meet along it.
                If FuType = "" Then
                    curv(0).SetBulge(2, 0.5)
                    placev(0).SetBulge(0, -0.5)
                    placev(0).SetBulge(2, -0.5)

                End If
            Else
                curv(0).SetBulge(0, -0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, -0.5)
                    placev(0).SetBulge(0, 0.5)
                    placev(0).SetBulge(2, 0.5)
                End If
            End If
        Case 90 To 180
            If PT.P1(0) < PT.P2(0) Then
                curv(0).SetBulge(0, -0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, -0.5)
                    placev(0).SetBulge(0, 0.5)
                    placev(0).SetBulge(2, 0.5)
                End If
            Else
                curv(0).SetBulge(0, 0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, 0.5)
                    placev(0).SetBulge(0, -0.5)
                    placev(0).SetBulge(2, -0.5)
                End If
            End If
        Case 180 To 269.99999999
            If PT.P1(1) < PT.P2(1) Then
                curv(0).SetBulge(0, -0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, -0.5)
                    placev(0).SetBulge(0, 0.5)
                    placev(0).SetBulge(2, 0.5)
                End If
            Else
                curv(0).SetBulge(0, 0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, 0.5)
                    placev(0).SetBulge(0, -0.5)
                    placev(0).SetBulge(2, -0.5)
                End If
            End If
        Case Is >= 270
            If PT.P1(0) < PT.P2(0) Then

                curv(0).SetBulge(0, 0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, 0.5)

                    placev(0).SetBulge(0, -0.5)
                    placev(0).SetBulge(2, -0.5)

                End If
            Else
                curv(0).SetBulge(0, -0.2)
                If FuType = "" Then
                    curv(0).SetBulge(2, -0.5)

                    placev(0).SetBulge(0, 0.5)
                    placev(0).SetBulge(2, 0.5)
                End If
            End If

    End Select

    ' DOTS fills the rhombus at scale 1 and NET fills the parallelogram at 0.8; Evaluate is called
    ' after the loop and pattern settings so the fill reflects them.
    Schraff = AcDoc.ModelSpace.AddHatch(1, "DOTS", True)
    Schraff.AppendOuterLoop(curv)

    Schraff.PatternScale = 1
    Schraff.Evaluate()

    Schraff2 = AcDoc.ModelSpace.AddHatch(1, "NET", True)
    Schraff2.AppendOuterLoop(placev)
    Schraff2.PatternAngle = winkelU

    Schraff2.PatternScale = 0.8
    Schraff2.Evaluate()
    If CheckLayer("PL_HATCH", AcDoc, False) Then
        Schraff.Layer = "PL_HATCH"
        Schraff2.Layer = "PL_HATCH"

    End If
    AcDoc.Regen(ZcRegenType.zcActiveViewport)

    Objekt(0) = Schraff2
    Objekt(1) = Schraff


    ' USERI1 serves as a counter kept in the drawing: its current value goes into the group name
    ' and the incremented value is written back, while the twelve-digit timestamp keeps names
    ' apart if the counter is reset.
    CT = AcDoc.GetVariable("USERi1")
    AcDoc.SetVariable("USERi1", CT + 1)

    Group = AcDoc.Groups.Add("FU" & CT & "_" & Format(Now, "yyMMddHHmmss").ToString)

    Group.AppendItems(curv)
    Group.AppendItems(placev)

    Group.AppendItems(Objekt)

    ' The block goes in at P1, unscaled and unrotated; its NAME attribute receives the group name,
    ' which ties the label to its group.
    Ins = PT.P1
    Block = AcDoc.ModelSpace.InsertBlock(Ins, "telvovan_def2.dwg", 1, 1, 1, 0)
    Attr = Block.GetAttributes
    Dim vbstrint As Object
    For I = LBound(Attr) To UBound(Attr)
        vbstrint = Attr(I).TagString
        If vbstrint = "PRF" Then
            Attr(I).TextString = txJoin
        Else
            If vbstrint = "MAT" Then
                Attr(I).TextString = "PL_CONT"
            Else
                If vbstrint = "NAME" Then
                    Attr(I).TextString = Group.Name
                End If
            End If
        End If
    Next I
    If CheckLayer("TELVOVAN_DEF", AcDoc, False) Then
        Block.Layer = "TELVOVAN_DEF"
    End If
    ' AppendItems takes an array, so the block is wrapped in a one-element array.
    Dim Entities(0) As ZcadEntity
    Entities(UBound(Entities)) = Block
    Group.AppendItems(Entities)

Fuge1_Exit:
    Exit Function

' Errors 0 and 13 end the function silently. The handler deletes nothing, so objects drawn before
' a failure stay in the drawing outside any group.
Fuge1_Err:
    Select Case Err.Number
        Case -2147418113
            MsgBox(txTemplateMissed, vbCritical,)
        Case 0, 13
        Case Else
            MsgBox(Err.Number & " " & Err.Description, vbSystemModal,)
            Err.Clear()
    End Select

End Function
    ''' <summary>
    ''' check is reset first so a cord from an earlier run is not added to this group. The outline
    ''' and hatch come from Fuge through Bo and Schraff1, and the optional cord comes from Schnur
    ''' through S and Ha. The group and the labelled block follow the same naming and attribute
    ''' scheme as Fuge1.
    ''' </summary>
    Private Sub Fuge4Punkt()
        check = False
        ACADINI()
        If Acad Is Nothing Then Exit Sub
        Eingabe2()
        If PT4 Is Nothing Then Exit Sub
        Fuge()
        AbfrageStopfschnur()

        Dim CT
        Dim Block As ZcadBlockReference
        Dim Attr As Object()
        Dim I As Integer

        CT = AcDoc.GetVariable("USERi1")
        AcDoc.SetVariable("USERi1", CT + 1)


        Dim Group As ZcadGroup = AcDoc.Groups.Add("FU" & CT & "_" & Format(Now, "yyMMddHHmmss").ToString)

        Block = AcDoc.ModelSpace.InsertBlock(Insertionpoint:=PT1, BlockName:="telvovan_def2.dwg", _
                                             XScale:=1, YScale:=1, ZScale:=1, Rotation:=0)
        Attr = Block.GetAttributes

        For I = LBound(Attr) To UBound(Attr)
            Select Case Attr(I).TagString
                Case "PRF"
                    Attr(I).TextString = _
                   "Dichtfuge"
                Case "MAT"
                    Attr(I).TextString = "PL_CONT"
                Case "NAME"
                    Attr(I).TextString = Group.Name
            End Select
        Next I
        If CheckLayer("TELVOVAN_DEF", AcDoc, False) Then
            Block.Layer = "TELVOVAN_DEF"

        End If
        Group.AppendItems(Bo)
        Dim Entities(0) As ZcadEntity
        Entities(UBound(Entities)) = Block
        Group.AppendItems(Entities)

        Dim Objekt(0) As ZcadObject
        Objekt(0) = Schraff1
        Group.AppendItems(Objekt)

        Dim Object2(0) As ZcadObject
        ' S and Ha are grouped only when Schnur finished in this run.
        If check Then
            Group.AppendItems(S)
            Object2(0) = Ha
            Group.AppendItems(Object2)
        End If

    End Sub


    ''' <summary>
    ''' Draws the closed outline PT1, PT2, PT3, PT4 and sets the bulge of edge PT1–PT2 by
    ''' independent tests, each later match overriding the earlier ones. Example: PT1 (0,0), PT2
    ''' (10,5) and PT3 (12,20) get −0.2 from the first test, then 0.2 from the fifth and −0.2 from
    ''' the last. If PT1, PT2 and PT3 share an X value, no test matches and the edge stays straight.
    ''' </summary>
    Private Sub Fuge()

        Dim tempar(11) As Double

        tempar(0) = PT1(0)
        tempar(1) = PT1(1)
        tempar(2) = 0
        tempar(3) = PT2(0)
        tempar(4) = PT2(1)
        tempar(5) = 0
        tempar(6) = PT3(0)
        tempar(7) = PT3(1)
        tempar(8) = 0
        tempar(9) = PT4(0)
        tempar(10) = PT4(1)
        tempar(11) = 0

        Bo(0) = AcDoc.ModelSpace.AddPolyline(tempar)
        Bo(0).Closed = True


        If PT1(0) < PT2(0) And PT2(1) < PT3(1) Then

            Bo(0).SetBulge(0, -0.2)
        End If

        If PT1(0) > PT2(0) And PT2(1) < PT3(1) Then

            Bo(0).SetBulge(0, 0.2)
        End If


        If PT1(0) > PT2(0) And PT2(1) > PT3(1) Then
            Bo(0).SetBulge(0, -0.2)
        End If

        If PT1(0) < PT2(0) And PT2(1) > PT3(1) Then

            Bo(0).SetBulge(0, 0.2)
        End If

        If PT1(1) < PT2(1) And PT2(0) < PT3(0) Then

            Bo(0).SetBulge(0, 0.2)
        End If

        If PT1(1) > PT2(1) And PT2(0) < PT3(0) Then
            Bo(0).SetBulge(0, -0.2)
        End If

        If PT1(1) > PT2(1) And PT2(0) > PT3(0) Then

            Bo(0).SetBulge(0, 0.2)
        End If

        If PT1(1) < PT2(1) And PT2(0) > PT3(0) Then
            Bo(0).SetBulge(0, -0.2)
        End If

        ' This last test overrides all earlier ones whenever PT3 lies right of PT2, so the bulge
        ' is then always −0.2.
        If PT2(0) < PT3(0) Then
            Bo(0).SetBulge(0, -0.2)
        End If
        If CheckLayer("PL_CONT", AcDoc, False) Then
            Bo(0).Layer = "PL_CONT"
        End If
        ' The hatch is kept in Schraff1 so that Fuge4Punkt can add it to the group.
        Me.Schraff1 = AcDoc.ModelSpace.AddHatch(1, "DOTS", True)
        Schraff1.AppendOuterLoop(Bo)
        If CheckLayer("PL_HATCH", AcDoc, False) Then
            Schraff1.Layer = "PL_HATCH"
        End If
        Schraff1.PatternScale = 1
        Schraff1.Evaluate()

    End Sub
    ''' <summary>
    ''' Only "N" or "n" declines, so Enter, "J" or any other answer draws the cord, and a failed
    ''' prompt ends without one. Schnur has no handler of its own and runs under this On Error
    ''' Resume Next, so an error there, such as a cancelled pick, returns here before check is set.
    ''' </summary>
    Private Sub AbfrageStopfschnur()
        Dim Kord2 As String
        On Error Resume Next


        Kord2 = AcDoc.Utility.GetString(-1, txWithCord)
        If Err.Number <> 0 Then
            Exit Sub
        End If
        Select Case Kord2
            Case "N"
                Exit Sub
            Case "n"
                Exit Sub
        End Select
        Schnur()
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Takes two more points, rubber-banded first from PT4 and then from the second point, and
    ''' closes the outline PT4, Kord2, Kord3, PT3. Its closing edge lies on the PT3–PT4 edge of the
    ''' outline from Fuge, so the cord area adjoins the joint there.
    ''' </summary>
    Private Sub Schnur()

        Dim M
        Dim tempar(11) As Double
        Dim Kord2

        Dim Kord3

        M = AcDoc.Utility.TranslateCoordinates(PT4, ZcCoordinateSystem.zcWorld, _
                    ZcCoordinateSystem.zcUCS, 0)

        Kord2 = AcDoc.Utility.GetPoint(M, tx2Cord)


        M = AcDoc.Utility.TranslateCoordinates(Kord2, ZcCoordinateSystem.zcWorld, _
                     ZcCoordinateSystem.zcUCS, 0)
        Kord3 = AcDoc.Utility.GetPoint(M, tx3Cord)
        tempar(0) = PT4(0)
        tempar(1) = PT4(1)
        tempar(2) = 0

        tempar(3) = Kord2(0)
        tempar(4) = Kord2(1)
        tempar(5) = 0
        tempar(6) = Kord3(0)
        tempar(7) = Kord3(1)
        tempar(8) = 0
        tempar(9) = PT3(0)
        tempar(10) = PT3(1)
        tempar(11) = 0
        S(0) = AcDoc.ModelSpace.AddPolyline(tempar)
        S(0).Closed = True

        If CheckLayer("PL_CONT", AcDoc, False) Then
            S(0).Layer = "PL_CONT"
        End If

        Ha = AcDoc.ModelSpace.AddHatch(1, "NET", True)
        Ha.AppendOuterLoop(S)
        If CheckLayer("PL_HATCH", AcDoc, False) Then
            Ha.Layer = "PL_HATCH"
        End If


        ' The NET pattern runs at angle 0 here, whereas Fuge1 aligns it with the joint.
        Ha.PatternAngle = 0

        Ha.PatternScale = 0.8
        Ha.Evaluate()
        ' Set last, so check is True only when both the polyline and the hatch were created.
        check = True

    End Sub

End Class
