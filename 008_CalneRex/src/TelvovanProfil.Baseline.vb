' Gets a baseline polyline from the user and works out the geometry used to build offsets and
' per-vertex values along it in the active GrxCAD drawing. TelvovanBaseline selects a polyline or
' has the user draw one through DrawPolylineUser. It returns that polyline together with a
' reference point beside its first segment, built by GetOPoint and CalculatePoint. Pside and
' Offset make side copies of a polyline and force each offset onto the side of a given or computed
' point, while Ltdef_Ble turns a vertex list into per-vertex values corrected at corners by
' Diff_Ble. InsertBlockCommand places a block by sending a command line, and all of the code works
' through the MyDoc and AcDoc document objects.
Imports GcadVbaLib
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Runtime

Partial Module TelvovanProfil
#Region "Profili"
    ''' <summary>
    ''' Inserts BlkName at P1 by sending a -INSERT command line, then reads the last entity in the
    ''' drawing. It returns that entity only when it is a block reference whose Name equals BlkName
    ''' after backslashes became slashes; otherwise it returns Nothing.
    ''' </summary>
    Private Function InsertBlockCommand(ByVal BlkName As String, ByVal Scale As Double, ByVal P1 As Double(), _
                            Optional ByVal YScale As Double = 0, Optional ByVal Ang As Double = 0) As GcadBlockReference
        Dim ObjEnt As GcadEntity
        Dim TScale As String
        Dim TyScale As String
        Dim TAng As String
        Dim SelSet As GcadSelectionSet
        BlkName = Replace(BlkName, "\", "/")
        ' ATTREQ 0 keeps the insert from stopping at attribute prompts; it is set back to 1 once
        ' the command has been sent.
        MyDoc.SetVariable("ATTREQ", 0)
        ' Values are rounded to 4 decimals and any comma is turned into a dot so the command line
        ' parses under a comma decimal separator; e.g. 1,23456 becomes 1.2346.
        TScale = Replace(Math.Round(Scale, 4).ToString, ",", ".")
        TyScale = Replace(Math.Round(YScale, 4).ToString, ",", ".")
        TAng = Replace(Math.Round(Ang, 4).ToString, ",", ".")

        ' Two escapes cancel any command still running, so the insert text is not read as input to
        ' that command.
        MyDoc.SendCommand(Chr(27))
		MyDoc.SendCommand(Chr(27))
		' -INSERT
        MyDoc.SendCommand("_-Insert " & BlkName & vbCr & Replace(P1(0).ToString, ",", ".") & "," & Replace(P1(1).ToString, ",", ".") & "," & Replace(P1(2).ToString, ",", ".") & _
                          vbCr & TScale & vbCr & TyScale & vbCr & TAng & " ")
        MyDoc.SetVariable("ATTREQ", 1)
        MyDoc.Regen(GcRegenType.gcActiveViewport)
        ' The set name is made unique with the current time; the set only serves to pick the last
        ' entity and is deleted right away.
        SelSet = MyDoc.SelectionSets.Add(Now.ToString & "XXX2")
        CType(SelSet, GcadSelectionSet).Select(GcSelect.gcSelectionSetLast)
        ObjEnt = SelSet.Item(0)
        SelSet.Delete()
        If ObjEnt.ObjectName = "AcDbBlockReference" Or ObjEnt.ObjectName = "AcDbBlockInsert" Then
            If CType(ObjEnt, GcadBlockReference).Name = BlkName Then
                Return CType(ObjEnt, GcadBlockReference)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Collects points until the user presses Enter or cancels, and returns a lightweight polyline
    ''' through them. It returns Nothing when fewer than two points were picked or a GrxCAD error
    ''' occurred.
    ''' </summary>
    Private Function DrawPolylineUser(ByVal Question1 As String, ByVal Question2 As String) As GcadLWPolyline
        Dim Pt As Point3d
        Dim X As Object
        Dim Temp() As Double
        Dim Plin As GcadLWPolyline
        Dim NplinTemp As GcadLWPolyline
        Dim Count As Integer
        Dim Doc As Document
        Dim Db As Database
        Dim Ret As PromptPointResult
        Dim Opt As PromptPointOptions
        Try
            ' Temp holds flat x,y pairs and Count is the index of the last y, so starting at -1
            ' puts the first point in slots 0 and 1.
            Count = -1
            ReDim Temp(0)
            NplinTemp = Nothing
            Doc = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Db = Doc.Database
            Ret = Nothing
            'FIRST POINT
            Opt = New PromptPointOptions("")
            Opt.Message = Question1
            Ret = Doc.Editor.GetPoint(Opt)
            'PICK A POINT or enter key
            X = Nothing
            If Ret.Status = PromptStatus.OK Then X = Ret.Value
            If Not X Is Nothing Then
                Count = Count + 2
                ReDim Preserve Temp(Count)
                Temp(Count - 1) = X(0)
                Temp(Count) = X(1)
            Else
                ' Cancelling the first prompt returns Nothing without drawing anything.
                Return Nothing
            End If

            While Not X Is Nothing
                Try
                    'SUBSEQUENT POINTS...
                    Opt.Message = Question2
                    ' Later prompts rubber-band from the last point, and AllowNone lets Enter end
                    ' input; this sets X to Nothing and stops the loop.
                    Opt.UseBasePoint = True
                    Opt.BasePoint = If(X Is Nothing, Pt, X)
                    Opt.AllowNone = True
                    Ret = Doc.Editor.GetPoint(Opt)
                    If Ret.Status = PromptStatus.OK Then
                        X = Ret.Value
                    Else
                        X = Nothing
                    End If
                Catch ex As GrxCAD.Runtime.Exception
                    X = Nothing
                End Try
                'DRAW POLYLINE
                If Not NplinTemp Is Nothing Then NplinTemp.Delete()
                ' Each pass first removes the previous preview polyline and, when a point was
                ' added, draws a new preview through all points; the pass that ends the loop
                ' leaves no preview behind.
                If Not X Is Nothing Then
                    Count = Count + 2
                    ReDim Preserve Temp(Count)
                    Temp(Count - 1) = X(0)
                    Temp(Count) = X(1)
                    NplinTemp = MyDoc.ModelSpace.AddLightWeightPolyline(Temp)
                End If
            End While
            ' A length above 3 means at least two points (four doubles); a single pick gives
            ' length 2 and returns Nothing.
            If Temp.Length > 3 Then
                Plin = MyDoc.ModelSpace.AddLightWeightPolyline(Temp)
                Plin.Update()
                Return Plin
            Else
                Return Nothing
            End If
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns a two-element array. Element 0 is the baseline polyline, or Nothing when nothing
    ''' usable was picked or drawn, or a GrxCAD error occurred. Element 1 is a point beside the
    ''' first segment's midpoint.
    ''' </summary>
    Private Function TelvovanBaseline() As Object
        Dim TempAr(1) As Object
        Dim Yret As Object
        Dim P2 As GcadEntity
        Dim P1 As GcadEntity
        Dim X As Object
        Dim SelSet As GcadSelectionSet
        Debug.Print("Start_Baseline: " & Now.ToString)
        Dim eee As GrxCAD.Runtime.Exception
        'CLICK OR CREATE FIRST LINE
        'the first line's start will be the starting point
        'of all the others lines
        Try
            'GET LINE
            P2 = Nothing
            X = Nothing
            SelSet = Nothing
            Try
                ' Only the first selected entity is used; if nothing is selected or selection
                ' fails, the user draws the baseline instead.
                SelSet = AcDoc.SelectionSets.Add(Now.ToString & "baseline")
                SelSet.SelectOnScreen()
                If SelSet.Count > 0 Then
                    P2 = SelSet(0)
                End If
            Catch ex As GrxCAD.Runtime.Exception
            Finally
                SelSet.Delete()
            End Try
            If P2 Is Nothing Then
                P2 = DrawPolylineUser(txFirstPoint, txNextPoint)
            Else
                ' A selection that is not a polyline stops here, with element 0 set to Nothing.
                If P2.ObjectName <> "AcDbPolyline" And P2.ObjectName <> "AcDbLightWeightPolyline" Then
                    MsgBox(txNotPline, MsgBoxStyle.SystemModal)
                    TempAr(0) = Nothing
                    Return TempAr
                End If
            End If
            P1 = P2
            If Not P1 Is Nothing Then
                TempAr(0) = P1
                Dim ArrC() As Double
                Dim PtOffset() As Double
                ' For a closed polyline the user picks which side the point should fall on.
                If CType(P2, Object).Closed = True Then
                    PtOffset = AcDoc.Utility.GetPoint(, txOffset)
                    Dim PointArray() As Double
                    Dim Lun As Double
                    Dim RijTrue As Boolean
                    Dim Pline2 As GcadLWPolyline = CType(P1, GcadLWPolyline)
                    PointArray = Pline2.Coordinates
                    RijTrue = True
                    ' Growing the array by two and copying the first vertex to the end adds the
                    ' closing segment to the side test; e.g. a 4-vertex square goes from 8 to 10
                    ' values and the loop checks 4 segments.
                    ReDim Preserve PointArray(CInt(PointArray.Length) + 1)
                    PointArray(PointArray.Length() - 2) = PointArray(0)
                    PointArray(PointArray.Length() - 1) = PointArray(1)

                    ReDim ArrC(2)
                    Dim ArrD(2) As Double
                    ArrC(0) = PointArray(0)
                    ArrC(1) = PointArray(1)
                    ArrC(2) = 0
                    ArrD(0) = PointArray(2)
                    ArrD(1) = PointArray(3)
                    ArrD(2) = 0
                    ' Lun is half the first segment, so the resulting point sits level with that
                    ' segment's midpoint.
                    Lun = DistanceBtween2Points(ArrC, ArrD) / 2
                    For NI As Integer = 0 To (PointArray.Length() / 2) - 2
                        Dim PtArray(2) As Double
                        Dim PtArrayA(2) As Double
                        Dim Ang1 As Double
                        Dim Ang2 As Double
                        Dim Ang3 As Double
                        PtArray(0) = PointArray(NI * 2)
                        PtArray(1) = PointArray(NI * 2 + 1)
                        PtArray(2) = 0
                        PtArrayA(0) = PointArray(NI * 2 + 2)
                        PtArrayA(1) = PointArray(NI * 2 + 3)
                        PtArrayA(2) = 0
                        Ang1 = AcDoc.Utility.AngleFromXAxis(PtArray, PtArrayA)
                        Ang2 = AcDoc.Utility.AngleFromXAxis(PtArray, PtOffset)
                        ' Ang3 is the picked point's direction minus the segment's direction. A
                        ' value above π, or between -π and 0, puts the point clockwise (to the
                        ' right) of that segment, and any such segment clears RijTrue.
                        Ang3 = Ang2 - Ang1
                        If Ang3 > Math.PI Or (Ang3 > -1 * Math.PI And Ang3 < 0) Then
                            RijTrue = False
                        End If
                    Next
                    ' CalculatePoint shifts to the left of the direction it is given, so swapping
                    ' C and D puts the point 10 units to the right of the first segment instead of
                    ' the left.
                    If RijTrue = True Then
                        X = CalculatePoint(ArrC, ArrD, Lun, 10)
                    Else
                        X = CalculatePoint(ArrD, ArrC, Lun, 10)
                    End If
                    TempAr(1) = X
                Else

                    ' Open polylines get no side prompt: the point is the first segment's midpoint
                    ' moved 200 units to its left.
                    Yret = GetOPoint(P1, 1, 200)
                    TempAr(1) = Yret
                End If
                Debug.Print("End_Baseline: " & Now.ToString)
                Return TempAr
            Else
                TempAr(0) = Nothing
                Return TempAr
            End If
        Catch eee
            TempAr(0) = Nothing
            Return TempAr

        End Try

    End Function

    ''' <summary>
    ''' Takes a point on the first segment of Nam: its midpoint for Mode 1, its second vertex for
    ''' Mode 3, and its first vertex for any other Mode. It then moves that point Dist2 to the left
    ''' of the segment through CalculatePoint.
    ''' </summary>
    Private Function GetOPoint(ByVal Nam As Object, ByVal Mode As Integer, _
                               ByVal Dist2 As Double) As Object
        Dim Pline As GcadLWPolyline
        Dim PlinePoint() As Double
        Dim AC() As Double
        Dim BD() As Double
        Dim Dist As Double

        Pline = Nam
        PlinePoint = Pline.Coordinates
        ReDim AC(2)
        ReDim BD(2)
        AC(0) = PlinePoint(0)
        AC(1) = PlinePoint(1)
        AC(2) = 0
        BD(0) = PlinePoint(2)
        BD(1) = PlinePoint(3)
        BD(2) = 0
        Dist = 0
        If Mode = 1 Then Dist = DistanceBtween2Points(AC, BD) / 2
        If Mode = 2 Then Dist = 0
        If Mode = 3 Then Dist = DistanceBtween2Points(AC, BD)
        GetOPoint = CalculatePoint(AC, BD, Dist, Dist2)
    End Function

    ''' <summary>
    ''' Returns the Euclidean distance over as many coordinates as Point1 has, so Point2 must be at
    ''' least as long; e.g. (0,0,0) to (3,4,0) gives 5.
    ''' </summary>
    Private Function DistanceBtween2Points(ByVal Point1() As Double, ByVal Point2() As Double) As Double
        Dim Cdist As Double
        Dim NI As Integer
        Cdist = 0
        For NI = 0 To Point1.Length - 1
            Cdist = Cdist + (Point1(NI) - Point2(NI)) ^ 2
        Next
        DistanceBtween2Points = Math.Sqrt(Cdist)
    End Function

    ''' <summary>
    ''' Rotates the local offset (DistX along Pt1→Pt2, DistY to its left) by that direction's angle
    ''' and adds it to Pt1; e.g. Pt1 (0,0,0), Pt2 (10,0,0), DistX 5, DistY 10 gives (5,10,0).
    ''' </summary>
    Private Function CalculatePoint(ByVal Pt1 As Double(), ByVal Pt2 As Double(), ByVal DistX As Double, _
                           ByVal DistY As Double) As Object
        Dim Dist1 As Double
        Dim Ang As Double
        Dim Dist2 As Double
        Dim Pnew() As Double
        Dim Quota As Double

        Ang = AcDoc.Utility.AngleFromXAxis(Pt1, Pt2)
        Dist2 = DistX * Math.Sin(Ang)
        Dist1 = DistX * Math.Cos(Ang)
        ' A zero or negative DistY adds no sideways shift.
        If DistY > 0 Then
            Dist1 = Dist1 - DistY * Math.Sin(Ang)
            Dist2 = Dist2 + DistY * Math.Cos(Ang)
        End If
        Quota = 0
        ' Z comes from Pt1 when it has three coordinates, else 0, and every coordinate is rounded
        ' to 4 decimals.
        If Pt1.Length > 2 Then Quota = Pt1(2)
        ReDim Pnew(2)
        Pnew(0) = Math.Round(Dist1 + Pt1(0), 4)
        Pnew(1) = Math.Round(Dist2 + Pt1(1), 4)
        Pnew(2) = Math.Round(Quota, 4)
        CalculatePoint = Pnew
    End Function
#End Region

#Region "DettaglioBrachiBasili"
    ''' <summary>
    ''' Appends one offset or copy of ObjList(0) to ObjList for each value in Vl, so entry NI lands
    ''' at index NI+1 only when the list starts with one item. Hl, when given, needs an entry for
    ''' each Vl value and picks the hidden layer for 0 and the edge layer otherwise.
    ''' </summary>
    Private Function Pside(ByVal ObjList As ArrayList, ByVal Vl() As Double, _
                  ByVal PtOffset As Object, Optional ByVal Hl() As Integer = Nothing) As ArrayList
        Dim NI As Integer
        Dim NPol As GcadLWPolyline
        Dim OsMode As Integer
        Dim eee As GrxCAD.Runtime.Exception

        ' Object snaps are switched off during the offsets, and the value read here is restored in
        ' Finally; the minus one and plus one cancel out.
        OsMode = MyDoc.GetVariable("OSMODE")
        OsMode -= 1
        Try
            MyDoc.SetVariable("OSMODE", 0)
            For NI = 0 To Vl.Length - 1
                ' Distances within 0.001 of zero give a plain copy instead of an offset.
                If Math.Abs(Vl(NI)) > 0.001 Then
                    NPol = Offset(ObjList(0), Vl(NI), PtOffset)
                Else
                    NPol = ObjList(0).Copy
                End If
                ObjList.Add(NPol)
                If Not Hl Is Nothing Then
                    If Hl(NI) = 0 Then ObjList(NI + 1).Layer = LayHidd Else ObjList(NI + 1).Layer = LayEdge
                End If

            Next
        Catch eee
        Finally
            MyDoc.SetVariable("OSMODE", OsMode + 1)
        End Try
        ' A GrxCAD error ends the loop silently, so the list may hold fewer new entries than Vl
        ' has values.
        Return ObjList
    End Function

    ''' <summary>
    ''' Offsets Obj1 by Dist and takes the first resulting polyline. If it lies on the wrong side,
    ''' it is deleted and Obj1 is offset by -Dist instead; the redone offset is not checked again.
    ''' </summary>
    Private Function Offset(ByVal Obj1 As Object, ByVal Dist As Double, Optional ByVal Poffset As Object = Nothing) As Object
        Dim Obj2, ObjError
        Dim Obj2Line() As Double
        Dim PtError() As Double
        Dim AC() As Double
        Dim BD() As Double
        Dim AC2() As Double
        Dim BD2() As Double
        Dim ABS2 As Double
        Dim Pof As GcadLWPolyline
        Dim Pline As GcadLWPolyline
        Dim PlinePoint() As Double
        Dim AloneD As Integer
        Dim AloneD2 As Integer
        Dim Dang As Double
        Dim Dang2 As Double
        Dim DiffAng As Double
        Dim DiffAng1 As Double

        Obj2 = Obj1.Offset(Dist)
        Pof = CType(Obj2(0), GcadLWPolyline)
        Obj2Line = Pof.Coordinates
        Pline = CType(Obj1, GcadLWPolyline)
        PlinePoint = Pline.Coordinates
        ReDim AC(2)
        ReDim BD(2)
        ObjError = Nothing
        ReDim PtError(2)
        ReDim AC2(2)
        ReDim BD2(2)
        AC(0) = Obj2Line(0)
        AC(1) = Obj2Line(1)
        AC(2) = 0
        BD(0) = Obj2Line(2)
        BD(1) = Obj2Line(3)
        BD(2) = 0

        ' Without Poffset, the reference is the first vertex moved |Dist| to the left of the first
        ' segment.
        If Poffset Is Nothing Then
            ObjError = GetOPoint(Obj1, 2, Math.Abs(Dist))
        Else
            ObjError = Poffset
        End If
        ' Poffset must supply three coordinates.
        PtError(0) = ObjError(0)
        PtError(1) = ObjError(1)
        PtError(2) = ObjError(2)
        If Poffset Is Nothing Then
            ' ABS2 is the distance from the offset's start to the reference; e.g. Dist 5 on a
            ' first segment (0,0)→(10,0) gives reference (0,5), so an offset starting at (0,-5) is
            ' 10 away.
            ABS2 = DistanceBtween2Points(AC, PtError)
            If Dist < 0 Then
                ' A negative Dist is redone only when that start lies more than 2|Dist| plus 0.001
                ' from the reference.
                If ABS2 - (Dist * -2) > 0.001 Then
                    Obj2(0).Delete()
                    Obj2 = Obj1.Offset(-Dist)
                End If
            Else
                ' A positive Dist is redone unless the start lies within 0.001 of the reference.
                If ABS2 > 0.001 And Dist > 0 Then
                    Obj2(0).Delete()
                    Obj2 = Obj1.Offset(-Dist)
                End If
            End If
        Else
            AC2(0) = PlinePoint(0)
            AC2(1) = PlinePoint(1)
            AC2(2) = 0
            BD2(0) = PlinePoint(2)
            BD2(1) = PlinePoint(3)
            BD2(2) = 0
            Dang = AcDoc.Utility.AngleFromXAxis(AC2, AC)
            Dang2 = AcDoc.Utility.AngleFromXAxis(AC2, BD2)

            ' With Poffset, the clockwise test from TelvovanBaseline is applied against the
            ' original first segment twice: once for the given point and once for the offset's
            ' start. Differing sides mean the offset went the wrong way.
            DiffAng1 = AcDoc.Utility.AngleFromXAxis(AC2, PtError)
            DiffAng = DiffAng1 - Dang2
            DiffAng1 = Dang - Dang2
            AloneD = 0
            AloneD2 = 0
            If DiffAng > Math.PI Or (DiffAng > -1 * Math.PI And DiffAng < 0) Then
                AloneD = 1
            End If
            If DiffAng1 > Math.PI Or (DiffAng1 > -1 * Math.PI And DiffAng1 < 0) Then
                AloneD2 = 1
            End If
            If Not (AloneD2 = AloneD) Then
                Obj2(0).Delete()
                Obj2 = Obj1.Offset(-Dist)
            End If
        End If
        ' Only the first entity produced by the offset is updated and returned.
        Obj2(0).Update()
        Return Obj2(0)
    End Function

    ''' <summary>
    ''' Computes a corner correction at Pi2 between Pi1 and Pi3. It returns |Htot·sin(mean of the
    ''' two edge angles) / sin(half their difference)| minus Htot, and results under 0.01 become 0.
    ''' </summary>
    Private Function Diff_Ble(ByVal Pi1() As Double, ByVal Pi2() As Double, ByVal Pi3() As Double, ByVal Inside As Integer, _
                       ByVal VerPt() As Double, ByVal PtStart() As Double, _
                       ByVal ValRad As Double, ByVal Thick As Double) As Double
        'ANGTRA CALCULATION
        Dim RiDr As Boolean
        Dim Alpha As Double
        Dim Alphac As Double
        Dim diffang As Double
        Dim VrD As Double
        Dim Dal As Double
        Dim Htot As Double
        Dim Acz As Double
        Dim bit As Double
        Dim At As Double
        Dim bit2 As Double

        'DATA ACQUISITION
        Try
            RiDr = False
            'DIRECT CALCULATION
            Alpha = MyDoc.Utility.AngleFromXAxis(Pi2, Pi1)
            Alphac = MyDoc.Utility.AngleFromXAxis(Pi2, Pi3)
            diffang = Alpha - Alphac
            ' VrD is half of Alpha minus Alphac, while diffang is the reverse difference
            ' normalised into 0 to 2π to show which way the corner turns.
            VrD = diffang / 2
            diffang = Alphac - Alpha
            If diffang < 0 Then diffang = 2 * Math.PI + diffang
            Htot = 0
            ' Inside 0 sets RiDr. ValRad plus Thick is used when RiDr is set and diffang is at
            ' least π, or when RiDr is not set and diffang is below π; otherwise ValRad alone is
            ' used.
            If Inside = 0 Then RiDr = True
            If RiDr = False And diffang < Math.PI Then Htot = ValRad + Thick
            If RiDr = False And diffang >= Math.PI Then Htot = ValRad
            If RiDr = True And diffang >= Math.PI Then Htot = ValRad + Thick
            If RiDr = True And diffang < Math.PI Then Htot = ValRad
            ' E.g. Pi1 (0,10), Pi2 (0,0), Pi3 (10,10), Inside 0, ValRad 2, Thick 1: Alpha is π/2,
            ' Alphac π/4, VrD π/8, and diffang 7π/4 gives Htot 3. Then bit is 7.8394, Dal 5π/8, At
            ' 7.2426, and the result 4.2426.
            bit = Htot / Math.Sin(VrD)
            Dal = (Math.PI - (Alphac + VrD))
            At = bit * Math.Sin(Dal)
            bit2 = At
            If At < 0 Then At = -At
            Acz = At - Htot
            If Acz < 0.01 Then Acz = 0
            Diff_Ble = Acz
        Catch eee As GrxCAD.Runtime.Exception
            ' Only a GrxCAD error returns 0 here.
            Diff_Ble = 0
        End Try
    End Function
    ''' <summary>
    ''' Turns the flat x,y vertex list Pl into one value per vertex. Element 0 is Ptk1 minus the
    ''' first y; each later element is the first y minus that vertex's y, minus its Diff_Ble corner
    ''' correction, plus element 0.
    ''' </summary>
    Private Function Ltdef_Ble(ByVal Pl() As Double, ByVal Ptk1 As Double, ByVal Inside As Integer, _
                        ByVal VerPt() As Double, ByVal ValRad As Double, _
                        ByVal Thick As Double) As Double()
        Dim DiffVal As Double
        Dim NPt As Integer
        Dim Pc1() As Double
        Dim Pc2() As Double
        Dim Pc3() As Double
        Dim Ltd() As Double
        Dim Rad1 As Double
        Dim NI As Integer
        Dim NI2 As Integer
        Dim Valore As Double
        Dim PointX() As Double

        ' NPt counts vertices, so Pl must hold whole x,y pairs.
        NPt = CInt(Pl.Length / 2)

        ReDim Ltd(0)
        Dim Pt1 As Double
        Dim Pt2 As Double
        Rad1 = Pl(1)
        DiffVal = 0

        ReDim Pc1(2)
        ReDim Pc2(2)
        ReDim Pc3(2)
        Pc1(0) = Math.Round(Pl(0), 6)
        Pc1(1) = Math.Round(Pl(1), 6)
        Pc1(2) = 0

        ' PointX keeps the first vertex for every Diff_Ble call, while Pc1 advances as the
        ' previous vertex.
        ReDim PointX(2)
        For NI = 0 To Pc1.Length - 1
            PointX(NI) = Pc1(NI)
        Next
        Ltd(0) = 0
        If Not (Ptk1 - Rad1 = 0) Then Ltd(0) = Ptk1 - Rad1

        For NI = 1 To NPt - 1
            ' Coordinates are rounded to 6 decimals before use.
            Pt1 = Math.Round(Pl(NI * 2 + 1), 6)
            Pc2(0) = Math.Round(Pl(NI * 2), 6)
            Pc2(1) = Pt1
            Pc2(2) = 0
            DiffVal = 0
            ' The last vertex has no following vertex, so it gets no corner correction.
            If NI < (NPt - 1) Then
                Pt2 = Math.Round(Pl((NI + 1) * 2 + 1), 6)
                Pc3(0) = Math.Round(Pl((NI + 1) * 2), 6)
                Pc3(1) = Pt2
                Pc3(2) = 0
                DiffVal = Diff_Ble(Pc1, Pc2, Pc3, Inside, VerPt, PointX, ValRad, Thick)
                ' The correction is subtracted when the next vertex's y is not lower and added
                ' when it is lower.
                If Pt2 < Pt1 Then
                    DiffVal = -1 * DiffVal
                End If

            End If
            ' E.g. a first y of 10 and Ptk1 of 12 give element 0 = 2, so a last vertex at y 4
            ' gives (10 - 4) - 0 + 2 = 8.
            Valore = (Rad1 - Pt1) - DiffVal + Ltd(0)
            ReDim Preserve Ltd(NI)
            Ltd(NI) = Valore
            For NI2 = 0 To Pc1.Length - 1
                Pc1(NI2) = Pc2(NI2)
            Next
        Next
        Return Ltd
    End Function
#End Region
End Module
