' Helpers for building profile baselines in BricsCAD, using its COM automation objects and the
' .NET editor prompts. They insert blocks through the command line, let the user pick or draw a
' lightweight polyline, and derive reference points and parallel copies from it. TelvovanBaseline
' gets a polyline, either selected or drawn with DrawPolylineUser, and returns it with a point set
' off its first segment through GetOPoint and CalculatePoint. Pside and Offset make side-aware
' parallel copies and assign their layers, while Ltdef_Ble and Diff_Ble turn vertex heights into
' values measured from a reference height. Polylines move around as flat Double arrays of x,y
' pairs, and single points as x,y,z triples.
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Math
Imports Bricscad.EditorInput
Imports BricscadDb
Imports BricscadApp
Imports System.Reflection
Imports System.Linq

Imports BrxDbLib
Imports BrxApLib
Imports BrxGeLib

Partial Module TelvovanProfil

#Region "Moduli General"


    ''' <summary>
    ''' Prompt and message texts used by TelvovanBaseline: the first and next point prompts for
    ''' DrawPolylineUser, the message shown when the selection is not a polyline, and the prompt for
    ''' the side point of a closed curve.
    ''' </summary>
    Dim txFirstPoint As String
    Dim txNextPoint As String
    Dim txNotPline As String
    Dim txOffset As String


    ''' <summary>
    ''' Inserts a block by sending "-Insert" on the command line, then finds the new entity as the
    ''' last one added to the drawing. It returns the reference only when the last entity is a block
    ''' reference whose name matches BlkName, either as given or as a file name without extension;
    ''' otherwise it returns Nothing. A YScale of 0 means uniform scaling with Scale.
    ''' </summary>
    Private Function InsertBlockCommand(ByVal BlkName As String, ByVal Scale As Double, _
                      ByVal P1 As Double(), Optional ByVal YScale As Double = 0, Optional ByVal Ang As Double = 0) As BricscadDb.AcadBlockReference

        Dim i As Byte
        Dim P2 As Double()
        Dim sPoint As String
        Dim SelObject As BricscadDb.AcadEntity
        Dim NewBlock As BricscadDb.AcadBlockReference

        Dim S As String
        Dim YS As String
        Dim A As String

        ' Backslashes are turned into forward slashes before the path goes into the command
        ' string.
        BlkName = Replace(BlkName, "\", "/")
        ' ATTREQ 0 stops the insert from prompting for attribute values, which would take the
        ' following tokens of the command string as answers; it is set back to 1 after the
        ' command.
        MyDoc.SetVariable("ATTREQ", 0)

        ' Values are rounded to 4 decimals and any comma becomes a dot, so a culture that writes
        ' 1,5 still sends 1.5, which the command line can parse; Chr(13) separates the answers.
        S = Replace(Round(Scale, 4).ToString, ",", ".")
        YS = Replace(Round(If(YScale = 0, Scale, YScale), 4).ToString, ",", ".")
        A = Replace(Round(Ang, 4).ToString, ",", ".")

        '====================================================
        MyDoc.SendCommand("_-Insert " & BlkName & Chr(13) & _
                                        Replace(P1(0).ToString, ",", ".") & "," & _
                                        Replace(P1(1).ToString, ",", ".") & "," & _
                                        Replace(P1(2).ToString, ",", ".") & Chr(13) & S & Chr(13) & YS & Chr(13) & A & " ")
        MyDoc.SetVariable("ATTREQ", 1)

        MyDoc.Regen(BricscadDb.AcRegenType.acActiveViewport)

        ' The set name is built from the current time so it does not collide with existing set
        ' names; the set is deleted right after reading the last entity.
        Dim ss = MyDoc.SelectionSets.Add(Now.ToString & "XXX2")
        ss.Select(BricscadDb.AcSelect.acSelectionSetLast)
        SelObject = ss.Item(0)
        ss.Delete()

        If SelObject.ObjectName = "AcDbBlockReference" Or _
         SelObject.ObjectName = "AcDbBlockInsert" Then
            NewBlock = SelObject
            If NewBlock.Name = BlkName OrElse NewBlock.Name = System.IO.Path.GetFileNameWithoutExtension(BlkName) Then
                Return NewBlock
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user click points one after another until Enter or cancel, and draws the result as
    ''' a lightweight polyline. It returns Nothing if the first prompt is not answered or fewer than
    ''' two points were given. Points are stored as flat x,y pairs in VlTmp, and NumP is the index
    ''' of the last y.
    ''' </summary>
    Private Function DrawPolylineUser(ByVal Question1 As String, ByVal Question2 As String) As BricscadDb.AcadLWPolyline
        Try
            Dim RaTmp As String
            Dim RaTmp1 As String
            Dim NumP As Integer = -1
            Dim VlTmp(0) As Double
            Dim I3 As Byte
            Dim PTmp As BricscadDb.AcadLWPolyline = Nothing
            Dim PTmp1 As Object = Nothing
            Dim PX1 As Double
            Dim LastPoint As New Point3d
            Dim CurDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim CurDb As Database = CurDoc.Database
            Dim Oname As BricscadDb.AcadLWPolyline = Nothing

            Dim PP As PromptPointResult = Nothing

            Dim pl As New PromptPointOptions("")

            pl.Message = Question1

            PP = CurDoc.Editor.GetPoint(pl)
            PTmp1 = Nothing
            If PP.Status = Bricscad.EditorInput.PromptStatus.OK Then
                PTmp1 = PP.Value
            End If
            If PTmp1 Is Nothing Then
                Return Nothing
            Else
                ' NumP starts at -1, so the first point fills indices 0 and 1; each further point
                ' grows the array by two.
                NumP += 2
                ReDim Preserve VlTmp(NumP)
                VlTmp(NumP - 1) = PTmp1(0)
                VlTmp(NumP) = PTmp1(1)
            End If

            While Not PTmp1 Is Nothing

                Try
                    pl.Message = Question2
                    ' The base point gives a rubber-band line from the last accepted point, and
                    ' AllowNone lets an empty Enter end the input.
                    pl.UseBasePoint = True
                    pl.BasePoint = If(PTmp1 Is Nothing, LastPoint, PTmp1)
                    pl.AllowNone = True


                    PP = CurDoc.Editor.GetPoint(pl)

                    If PP.Status = Bricscad.EditorInput.PromptStatus.OK Then
                        PTmp1 = PP.Value
                    Else
                        PTmp1 = Nothing
                    End If
                Catch ex As Exception
                    PTmp1 = Nothing
                End Try

                ' The preview polyline is deleted and rebuilt with all points on every round, so
                ' when input ends the last preview is removed and only the polyline made after the
                ' loop stays.
                If Not PTmp Is Nothing Then
                    PTmp.Delete()
                End If

                If Not PTmp1 Is Nothing Then

                    NumP += 2
                    ReDim Preserve VlTmp(NumP)
                    VlTmp(NumP - 1) = PTmp1(0)
                    VlTmp(NumP) = PTmp1(1)
                    PTmp = MyDoc.ModelSpace.AddLightWeightPolyline(VlTmp)
                End If
            End While

            ' More than 3 values means at least two points, for example 4 values for one segment.
            If VlTmp.Length > 3 Then

                Oname = MyDoc.ModelSpace.AddLightWeightPolyline(VlTmp)
                Oname.Update()
                Return Oname
            Else
                Return Nothing
            End If
        Catch ex As Exception


            MsgBox(Err.Description, vbSystemModal)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a two-element array: element 0 is the chosen or drawn polyline, or Nothing on
    ''' cancel, wrong type or error; element 1 is a reference point. For a closed curve the point
    ''' lies 10 units off the midpoint of the first segment, on the side worked out from a point the
    ''' user picks. For an open curve it lies 200 units to the left of that midpoint.
    ''' </summary>
    Private Function TelvovanBaseline()

        Dim DatOut(1)
        Dim OPoint
        Dim Pp As BricscadDb.AcadEntity

        'Create a new selection set
        Dim Curve As BricscadDb.AcadEntity = Nothing
        Dim ThisDrawing As Object = Nothing
        Dim selEnts As BricscadApp.AcadSelectionSet = Nothing

        Debug.Print("Start_Baseline: " & Now.ToString())
        Try
            Try
                ' Only the first selected entity is used; the set is deleted in Finally whether or
                ' not selection succeeded.
                selEnts = Common.AcDoc.SelectionSets.Add(Now.ToString & "baseline")
                selEnts.SelectOnScreen()
                If selEnts.Count > 0 Then
                    Curve = DirectCast(selEnts.Cast(Of Object)(). _
                        ElementAtOrDefault(0), BricscadDb.AcadEntity)
                End If
            Catch ex As System.Exception
            Finally
                selEnts.Delete()
            End Try

            If Curve Is Nothing Then
                Curve = DrawPolylineUser(txFirstPoint, txNextPoint)
            ElseIf Curve.ObjectName <> "AcDbPolyline" And Curve.ObjectName <> "AcDbLightWeightPolyline" Then
                MsgBox(txNotPline, vbSystemModal)
                DatOut(0) = Nothing
                Return DatOut
            End If
            Pp = Curve

            If Not Pp Is Nothing Then
                DatOut(0) = Pp
                If Curve.Closed = True Then  'closed curve

                    Dim TmpPoint1() As Double
                    Dim TmpPoint2() As Double
                    Dim TmpTick() As Double
                    Dim POffs(2) As Double
                    Dim AngInibase As Double
                    Dim AngFinbase As Double
                    Dim AngBase As Double
                    Dim IsInside As Boolean = True
                    Dim Quadran As Integer

                    POffs = Common.AcDoc.Utility.GetPoint(, txOffset)
                    ' The first vertex is appended to the coordinates so the loop also tests the
                    ' closing segment from the last vertex back to the first.
                    TmpTick = Pp.Coordinates
                    ReDim Preserve TmpTick(TmpTick.Length + 2 - 1)
                    TmpTick(TmpTick.Length - 2) = TmpTick(0)
                    TmpTick(TmpTick.Length - 1) = TmpTick(1)
                    ReDim TmpPoint1(2)
                    ReDim TmpPoint2(2)

                    TmpPoint1(0) = TmpTick(0)
                    TmpPoint1(1) = TmpTick(1)
                    TmpPoint1(2) = 0
                    TmpPoint2(0) = TmpTick(2)
                    TmpPoint2(1) = TmpTick(3)
                    TmpPoint2(2) = 0

                    Dim Dist_Points As Double = DistanceBtween2Points(TmpPoint1, TmpPoint2) / 2
                    Dim Qta_Punti_Poly As Integer = TmpTick.Length / 2
                    For t As Integer = 0 To Qta_Punti_Poly - 2
                        Dim A(2) As Double
                        Dim B(2) As Double
                        A(0) = TmpTick(t * 2)
                        A(1) = TmpTick(t * 2 + 1)
                        A(2) = 0
                        B(0) = TmpTick(t * 2 + 2)
                        B(1) = TmpTick(t * 2 + 3)
                        B(2) = 0
                        ' Side test: the angle to the picked point minus the segment angle, both
                        ' in 0..2π. A difference above π or between -π and 0 puts the point right
                        ' of the segment. For example, segment angle 0 and point angle 3π/2 give
                        ' 3π/2, which counts as right. IsInside stays true only if no segment sees
                        ' the point on its right.
                        AngInibase = Common.AcDoc.Utility.AngleFromXAxis(A, B)
                        AngFinbase = Common.AcDoc.Utility.AngleFromXAxis(A, POffs)
                        AngBase = AngFinbase - AngInibase
                        If AngBase > 3.14159265358979 Or (AngBase > -3.14159265358979 And AngBase < 0) Then
                            IsInside = False
                        End If
                    Next
                    If IsInside Then
                        OPoint = CalculatePoint(TmpPoint1, TmpPoint2, Dist_Points, 10)
                    Else
                        ' Swapping the points still lands on the first segment's midpoint, but the
                        ' perpendicular then points to the right of the original direction.
                        OPoint = CalculatePoint(TmpPoint2, TmpPoint1, Dist_Points, 10)
                    End If

                    DatOut(1) = OPoint
                Else  'Open path
                    Dim OPl = GetOPoint(Pp, 1, 200)
                    DatOut(1) = OPl
                End If
                Debug.Print("End_Baseline: " & Now.ToString())
                Return DatOut
            End If
            DatOut(0) = Nothing
            Return DatOut
        Catch ex As Exception
            DatOut(0) = Nothing
            Return DatOut
        End Try

    End Function

    ''' <summary>
    ''' Reference point from the first two vertices of Nam. Mode sets the distance along the first
    ''' segment: 1 is the midpoint, 2 the first vertex, 3 the second vertex, and any other value
    ''' gives 0. CalculatePoint then moves Dist2 to the left of the segment.
    ''' </summary>
    Private Function GetOPoint(ByVal Nam As Object, ByVal Mode As Integer, ByVal Dist2 As Double)
        Dim RaTmp As Double
        Dim Pt1(2) As Double
        Dim Pt2(2) As Double
        Dim TmpTick() As Double = Nam.Coordinates
        Dim OPoint
        ReDim Pt1(2)
        ReDim Pt2(2)
        Pt1(0) = TmpTick(0)
        Pt1(1) = TmpTick(1)
        Pt1(2) = 0
        Pt2(0) = TmpTick(2)
        Pt2(1) = TmpTick(3)
        Pt2(2) = 0
        RaTmp = 0
        If Mode = 1 Then
            RaTmp = DistanceBtween2Points(Pt1, Pt2) / 2
        ElseIf Mode = 2 Then
            RaTmp = 0
        ElseIf Mode = 3 Then
            RaTmp = DistanceBtween2Points(Pt1, Pt2)
        End If
        OPoint = CalculatePoint(Pt1, Pt2, RaTmp, Dist2)
        Return OPoint
    End Function

    ''' <summary>
    ''' Euclidean distance over as many coordinates as Point1 has; Point2 needs at least that many.
    ''' </summary>
    Private Function DistanceBtween2Points(ByVal Point1() As Double, ByVal Point2() As Double) As Double
        Dim Risul As Double
        Risul = 0
        For t As Integer = 0 To Point1.Length - 1
            Risul += (Point1(t) - Point2(t)) ^ 2
        Next
        Return Sqrt(Risul)
    End Function

    ''' <summary>
    ''' Moves DistX from Pt1 along the direction Pt1→Pt2, then, only when DistY &gt; 0, DistY along
    ''' the left perpendicular (-sin, cos). Example: Pt1=(0,0), Pt2=(0,10), DistX=5, DistY=10 gives
    ''' θ=π/2 and the point (-10,5,0). Z is copied from Pt1 when present, and all values are rounded
    ''' to 4 decimals.
    ''' </summary>
    Private Function CalculatePoint(ByVal Pt1() As Double, ByVal Pt2() As Double, _
                                    ByVal DistX As Double, ByVal DistY As Double)
        Dim RaTmp As Double
        Dim DXTmp As Double
        Dim DYTmp As Double
        Dim Zval As Double
        Dim OPoint(2) As Double
        RaTmp = Common.AcDoc.Utility.AngleFromXAxis(Pt1, Pt2)
        DYTmp = DistX * Math.Sin(RaTmp)
        DXTmp = DistX * Math.Cos(RaTmp)
        If DistY > 0 Then
            DXTmp = DXTmp - DistY * Math.Sin(RaTmp)
            DYTmp = DYTmp + DistY * Math.Cos(RaTmp)
        End If
        Zval = 0
        If Pt1.Length > 2 Then Zval = Pt1(2)
        ReDim OPoint(2)
        OPoint(0) = Math.Round(DXTmp + Pt1(0), 4)
        OPoint(1) = Math.Round(DYTmp + Pt1(1), 4)
        OPoint(2) = Math.Round(Zval, 4)
        Return OPoint
    End Function
    'Offset side
    Private Function Pside(ByVal ObjList As System.Collections.ArrayList, _
                           ByVal Vl As Double(), _
                           ByVal PtOffset, Optional ByVal Hl As Integer() = Nothing) As System.Collections.ArrayList
        Dim iq As Integer

        Dim OsmTmp As Integer = MyDoc.GetVariable("OSMODE")

        OsmTmp -= 1
        Try
            MyDoc.SetVariable("OSMODE", 0)
            For t As Integer = 0 To Vl.Length - 1
                Dim Nname As BricscadDb.AcadLWPolyline
                If Math.Abs(Vl(t)) > 0.001 Then
                    Nname = Offset(ObjList(0), Vl(t), PtOffset)
                Else
                    Nname = ObjList(0).Copy
                End If

                ObjList.Add(Nname)
                If Not Hl Is Nothing Then
                    If Hl(t) = 0 Then
                        ObjList(t + 1).Layer = LayHidd
                    Else
                        ObjList(t + 1).Layer = LayEdge
                    End If
                End If
            Next

        Catch ex As Exception
        Finally
            MyDoc.SetVariable("OSMODE", OsmTmp + 1)
        End Try
        Return ObjList
    End Function
    'Offset curve non-dynamic
    Private Function Offset(ByVal Obj1 As Object, ByVal Dist As Double, Optional Poffset = Nothing)

        Dim NameAr = Obj1.Offset(-Dist)
        Dim Obj3 As Double() = NameAr(0).Coordinates
        Dim Pt1(2) As Double
        Dim ptOff = Nothing
        Dim Obj2 As Double() = Obj1.Coordinates
        Dim VLine1(2) As Double
        Dim VLine2(2) As Double
        Dim VLined(2) As Double
        Dim VLineO(2) As Double
        ReDim Pt1(2)
        ReDim VLine1(2)
        ReDim VLine2(2)
        ReDim VLined(2)
        ReDim VLineO(2)
        Pt1(0) = Obj3(0)
        Pt1(1) = Obj3(1)
        Pt1(2) = 0
        VLine2(0) = Obj3(2)
        VLine2(1) = Obj3(3)
        VLine2(2) = 0
        If Poffset Is Nothing Then
            ptOff = GetOPoint(Obj1, 2, Abs(Dist))
        Else
            ptOff = Poffset
        End If
        VLine1(0) = ptOff(0)
        VLine1(1) = ptOff(1)
        VLine1(2) = ptOff(2)
        Dim DistP As Double
        If Poffset Is Nothing Then
            DistP = DistanceBtween2Points(Pt1, VLine1)
            If Dist < 0 Then
                ' For negative Dist the first try used +|Dist|; it is redone only when its start
                ' lies more than 2·|Dist| + 0.001 from the left-hand reference point.
                If DistP - (Dist * -2) > 0.001 Then
                    NameAr(0).Delete()
                    NameAr = Obj1.Offset(Dist)
                End If
            Else
                If DistP > 0.001 And Dist > 0 Then
                    NameAr(0).Delete()
                    NameAr = Obj1.Offset(Dist)
                End If
            End If
        Else
            VLined(0) = Obj2(0)
            VLined(1) = Obj2(1)
            VLined(2) = 0
            VLineO(0) = Obj2(2)
            VLineO(1) = Obj2(3)
            VLineO(2) = 0
            Dim AngIni1 = Common.AcDoc.Utility.AngleFromXAxis(VLined, Pt1)
            Dim AngIni2 = Common.AcDoc.Utility.AngleFromXAxis(VLined, VLineO)
            Dim AngIni3 = Common.AcDoc.Utility.AngleFromXAxis(VLined, VLine1)

            Dim AngTmp As Double = AngIni3 - AngIni2

            Dim AngTmp1 As Double = AngIni1 - AngIni2
            Dim Ptol1 As Integer = 0
            Dim Ptol2 As Integer = 0
            ' Same side test as in TelvovanBaseline: 1 marks the right side of the first original
            ' segment, once for Poffset and once for the offset's start vertex.
            If AngTmp > 3.14159265358979 Or (AngTmp > -3.14159265358979 And AngTmp < 0) Then
                Ptol1 = 1
            End If
            If AngTmp1 > 3.14159265358979 Or (AngTmp1 > -3.14159265358979 And AngTmp1 < 0) Then
                Ptol2 = 1
            End If
            If Ptol2 <> Ptol1 Then
                NameAr(0).Delete()
                NameAr = Obj1.Offset(Dist)
            End If
        End If
        NameAr(0).Update()
        Return NameAr(0)
    End Function
    'Ltdef() for bullnose and chamfers
    Private Function Diff_Ble(ByVal Pi1() As Double, ByVal Pi2() As Double, ByVal Pi3() As Double, _
                              ByVal Inside As Integer, ByVal VerPt() As Double, ByVal PtStart() As Double, _
                              ByVal ValRad As Double, ByVal Thick As Double) As Double
        Try
            Dim CircleInside As Boolean = False
            '-------------------------------------------------------
            Dim TmpAngle1 = MyDoc.Utility.AngleFromXAxis(Pi2, Pi1)
            Dim TmpAngle2 = MyDoc.Utility.AngleFromXAxis(Pi2, Pi3)
            Dim AngleBase = TmpAngle1 - TmpAngle2
            Dim Angletr = AngleBase / 2
            Dim TmpAngle As Double = TmpAngle2 - TmpAngle1
            If TmpAngle < 0 Then
                TmpAngle = (2 * Math.PI) + TmpAngle
            End If
            Dim Rad As Double = 0
            If Inside = 0 Then
                CircleInside = True
            End If
            ' The turn angle TmpAngle2 - TmpAngle1, brought into 0..2π, decides which side of the
            ' corner the thickness is added on.
            If Not CircleInside And TmpAngle < 3.14159265358979 Then
                Rad = ValRad + Thick
            End If
            If Not CircleInside And TmpAngle >= 3.14159265358979 Then
                Rad = ValRad
            End If
            If CircleInside And TmpAngle >= 3.14159265358979 Then
                Rad = ValRad + Thick
            End If
            If CircleInside And TmpAngle < 3.14159265358979 Then
                Rad = ValRad
            End If
            ' Example: Pi1=(-10,10), Pi2=(0,0), Pi3=(10,10), Inside=1, ValRad=2. This gives a turn
            ' of 3π/2 and Rad=2, so Dx=2/sin(π/4)=2.828. AngTr2 is π/2, so Dtr=2.828 and the
            ' result is 0.828.
            Dim Dx = Rad / Math.Sin(Angletr)
            Dim AngTr2 = Math.PI - (TmpAngle2 + Angletr)
            Dim Dtr = Dx * Math.Sin(AngTr2)
            Dim Dtr1 = Dtr
            If Dtr < 0 Then
                Dtr *= -1
            End If

            Dim Dvert = Dtr - Rad
            If Dvert < 0.01 Then
                Dvert = 0
            End If
            Return Dvert
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns one value per vertex of the flat x,y array Pl. The first is Ptk1 minus the first y.
    ''' Each later one works out to Ptk1 minus that vertex's y, minus the Diff_Ble corner gap, with
    ''' the first and last vertices getting no gap. Coordinates are rounded to 6 decimals before
    ''' use.
    ''' </summary>
    Private Function Ltdef_Ble(ByVal Pl() As Double, ByVal Ptk1 As Double, _
                                  ByVal Inside As Integer, ByVal VerPt() As Double, _
                                  ByVal ValRad As Double, ByVal Thick As Double) As Double()

        Dim NumPunti As Integer = Pl.Length / 2
        Dim Ltdef(0) As Double
        Dim Tmp As Double = Pl(1)
        Dim TmpYP As Double = 0
        Dim TmpPt1(2) As Double
        Dim TmpPt2(2) As Double
        Dim TmpPt3(2) As Double
        TmpPt1(0) = Math.Round(Pl(0), 6)
        TmpPt1(1) = Math.Round(Pl(1), 6)
        TmpPt1(2) = 0

        Dim PtStart(2) As Double
        For t As Integer = 0 To TmpPt1.Length - 1
            PtStart(t) = TmpPt1(t)
        Next
        Ltdef(0) = 0
        If (Ptk1 - Tmp) <> 0 Then Ltdef(0) = Ptk1 - Tmp
        For t As Integer = 1 To NumPunti - 1
            Dim cot As Double = Math.Round(Pl(t * 2 + 1), 6)
            TmpPt2(0) = Math.Round(Pl(t * 2), 6)
            TmpPt2(1) = cot
            TmpPt2(2) = 0
            TmpYP = 0
            If t < NumPunti - 1 Then
                Dim cot1 As Double = Math.Round(Pl((t + 1) * 2 + 1), 6)
                TmpPt3(0) = Math.Round(Pl((t + 1) * 2), 6)
                TmpPt3(1) = cot1
                TmpPt3(2) = 0
                TmpYP = Diff_Ble(TmpPt1, TmpPt2, TmpPt3, Inside, VerPt, PtStart, ValRad, Thick)
                ' The corner gap changes sign when the next vertex is lower than the current one.
                If cot1 < cot Then
                    TmpYP *= -1
                End If
            End If
            ' Example: Ptk1=2, first y=0, last y=-5 gives 0-(-5)-0+2 = 7.
            Dim TmpNewPt = Tmp - cot - TmpYP + Ltdef(0)
            ReDim Preserve Ltdef(t)
            Ltdef(t) = TmpNewPt
            ' The current vertex becomes the previous vertex for the next corner.
            For t1 As Integer = 0 To TmpPt1.Length - 1
                TmpPt1(t1) = TmpPt2(t1)
            Next
        Next
        Return Ltdef
    End Function

#End Region


End Module
