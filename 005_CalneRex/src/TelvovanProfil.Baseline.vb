' Polyline baseline and offset geometry helpers for a profile module, driving the active ZWCAD
' document through Common.AcDoc. TelvovanBaseline gets a base polyline, either picked or drawn
' through DrawPolylineUser. It pairs that polyline with a reference point that GetOPoint and
' CalculatePoint derive from its first segment. Pside makes parallel copies of the base with
' Offset, which uses AngleFromXAxis tests to decide the side, and puts the copies on layers.
' Ltdef_Ble walks a vertex list and uses Diff_Ble to correct the vertical distances at corners for
' a radius.
Imports System.Collections

Imports TELVOVAN_Lib.Mdl_Base
Imports TELVOVAN_Lib.Mdl_Const.Shared_Const
Imports TELVOVAN_Lib.Settings

Partial Module TelvovanProfil
    ' ............. Declare dei necessari Layer per la selezione


    Private Function InsertBlockCommand(ByVal BlkName As String, ByVal Scale As Double, _
                                        ByVal P1 As Double(), Optional ByVal YScale As Double = 0, _
                                        Optional ByVal Ang As Double = 0) As ZWCAD.ZcadBlockReference

        ' Inserts a block by typing the -INSERT command, then reads the new reference back as the
        ' last entity in the drawing. It returns Nothing unless that entity is a block reference
        ' whose name equals BlkName after the slash replacement.
        Dim Scl, Ys, An As String
        Dim Sset As ZWCAD.ZcadSelectionSet
        Dim oobject As ZWCAD.ZcadEntity
        Dim StR As ZWCAD.ZcadBlockReference

        BlkName = Replace(BlkName, "\", "/")
        ' ATTREQ 0 stops attribute prompts from consuming the scale and angle text that follows;
        ' it is set back to 1 once the command has been sent.
        Common.AcDoc.SetVariable("ATTREQ", 0)
        ' Values are rounded to 4 decimals and any comma becomes a dot, because the command line
        ' reads a comma as the coordinate separator; 1,25 becomes 1.25.
        Scl = Replace(Math.Round(Scale, 4).ToString(), ",", ".")
        Ys = Replace(Math.Round(YScale, 4).ToString(), ",", ".")
        An = Replace(Math.Round(Ang, 4).ToString(), ",", ".")

        ' Two escapes cancel any running command so the insert text starts at an empty prompt.
        Common.AcDoc.SendCommand(Chr(27))
        Common.AcDoc.SendCommand(Chr(27))

        ' The text answers the prompts in order: name, insertion point x,y,z, X scale, Y scale,
        ' rotation. The trailing space acts as the final Enter.
        Common.AcDoc.SendCommand("_-Insert " & BlkName & vbCr & Replace(P1(0).ToString(), ",", ".") & "," & _
                          Replace(P1(1).ToString(), ",", ".") & "," & Replace(P1(2).ToString(), ",", ".") & _
                          vbCr & Scl & vbCr & Ys & vbCr & An & " ")
        Common.AcDoc.SetVariable("ATTREQ", 1)
        Common.AcDoc.Regen(ZWCAD.ZcRegenType.zcActiveViewport)
        ' The set name includes the current time so repeated calls do not reuse a name.
        Sset = Common.AcDoc.SelectionSets.Add(Now.ToString & "XXX2")

        Sset.Select(ZWCAD.ZcSelect.zcSelectionSetLast)
        oobject = Sset.Item(0)
        Sset.Delete()

        If oobject.ObjectName = "AcDbBlockReference" Or oobject.ObjectName = "AcDbBlockInsert" Then
            StR = oobject
            If StR.Name = BlkName Then
                Return StR
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Lets the user pick vertices with a rubber band from the previous point while a temporary
    ''' polyline of all points so far is shown. It returns the finished polyline, or Nothing when
    ''' the first pick yields no point or an error occurs.
    ''' </summary>
    Private Function DrawPolylineUser(ByVal Question1 As String, ByVal Question2 As String) As ZWCAD.ZcadLWPolyline

        Dim Smpt As Object
        Dim i As Integer = -1
        ' Flat x0,y0,x1,y1,... list; i is the index of the last y written, starting at -1 so the
        ' first pair lands in 0 and 1.
        Dim Punti() As Double
        Dim Lwp, Lwp1 As ZWCAD.ZcadLWPolyline

        Try

            ReDim Punti(0)

            Lwp1 = Nothing

            Smpt = Common.AcDoc.Utility.GetPoint(, Question1)
            If Not (Smpt Is Nothing) Then
                i = i + 2
                ReDim Preserve Punti(i)
                Punti(i - 1) = Smpt(0)
                Punti(i) = Smpt(1)
            Else
                Return Nothing
            End If

            Do While Not (Smpt Is Nothing)
                Try
                    ' Any error from GetPoint, such as when input is ended, is turned into Nothing
                    ' and stops the loop.
                    Smpt = Common.AcDoc.Utility.GetPoint(Smpt, Question2)
                Catch ex As Exception
                    Smpt = Nothing
                End Try


                If Not (Lwp1 Is Nothing) Then

                    ' The preview is rebuilt on each pick, so the old one goes first; on the last
                    ' pass this also removes the final preview before the permanent polyline is
                    ' made.
                    Lwp1.Delete()

                End If

                If Not (Smpt Is Nothing) Then
                    i = i + 2
                    ReDim Preserve Punti(i)
                    Punti(i - 1) = Smpt(0)
                    Punti(i) = Smpt(1)

                    Lwp1 = Common.AcDoc.ModelSpace.AddLightWeightPolyline(Punti)

                End If

            Loop

            Lwp = Common.AcDoc.ModelSpace.AddLightWeightPolyline(Punti)

            Lwp.Update()

            Return Lwp

        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Returns a two-element array. Element 0 is the base polyline, or Nothing on cancel, wrong
    ''' type or error. Element 1 is a point beside the midpoint of the first segment.
    ''' </summary>
    Friend Function TelvovanBaseline() As Object

        Dim RetP(1) As Object
        Dim PtBase, Tmp As Object
        Dim Obj1, SEnbl As Object
        Dim i, Nseg As Integer
        Dim D1, An1, An2, VarAng As Double
        Dim Pty(), Ptx(), VertPt(), Pt1() As Double
        Dim Continua As Boolean


        Debug.Print("Start_Baseline: " & Now.ToString)

        Try
            Obj1 = Nothing
            PtBase = Nothing
            Try
                ' A failed pick leaves Obj1 as Nothing, which sends the user to draw the polyline
                ' instead.
                Common.AcDoc.Utility.GetEntity(Obj1, PtBase, txBaseObj)
            Catch ex As Exception


            End Try

            If (Obj1 Is Nothing) Then
                '**** 15/10/2008  Gestione dell'utente che non seleziona una polilinea e vuole lavorare in AUTOMATICO
                Obj1 = DrawPolylineUser(txFirstPoint, txNextPoint)
            Else
                If (Obj1.ObjectName <> "AcDbPolyline" And Obj1.ObjectName <> "AcDbLightWeightPolyline") Then
                    MsgBox(txNotPline, MsgBoxStyle.SystemModal)
                    RetP(0) = Nothing
                    Return RetP
                End If

            End If
            SEnbl = Obj1
            If Not (SEnbl Is Nothing) Then

                RetP(0) = SEnbl
                '***** 09/08/2010 *****
                If Obj1.Closed = True Then
                    ' For a closed polyline the user picks a point that shows the side to work on.
                    Pt1 = Common.AcDoc.Utility.GetPoint(, txOffset)

                    VertPt = SEnbl.Coordinates

                    Continua = True

                    '************  aggiunto il 13/09/2011
                    ReDim Preserve VertPt(VertPt.Length + 1)
                    ' Repeating the first vertex at the end lets the loop also test the closing
                    ' segment.
                    VertPt(VertPt.Length - 2) = VertPt(0)
                    VertPt(VertPt.Length - 1) = VertPt(1)
                    ReDim Pty(2), Ptx(2)
                    Ptx(0) = VertPt(0)
                    Ptx(1) = VertPt(1)
                    Ptx(2) = 0
                    Pty(0) = VertPt(2)
                    Pty(1) = VertPt(3)
                    Pty(2) = 0
                    D1 = DistanceBtween2Points(Ptx, Pty) / 2

                    ' Nseg counts vertices including the repeated first one, so i from 0 to Nseg-2
                    ' covers each segment once.
                    Nseg = VertPt.Length / 2
                    For i = 0 To Nseg - 2
                        Dim Pi1 As Double() = New Double(2) {}
                        Dim Pi2 As Double() = New Double(2) {}
                        Pi1(0) = VertPt(i * 2)
                        Pi1(1) = VertPt(i * 2 + 1)
                        Pi1(2) = 0

                        Pi2(0) = VertPt(i * 2 + 2)
                        Pi2(1) = VertPt(i * 2 + 3)
                        Pi2(2) = 0

                        An1 = Common.AcDoc.Utility.AngleFromXAxis(Pi1, Pi2)

                        An2 = Common.AcDoc.Utility.AngleFromXAxis(Pi1, Pt1)

                        ' Pt1's angle from the segment start minus the segment direction; a value
                        ' in (-π,0) or above π puts Pt1 on the right. For example, a segment along
                        ' +X with Pt1 below it gives 3π/2, so Continua becomes False.
                        VarAng = An2 - An1

                        If (VarAng > Math.PI Or (VarAng > (-Math.PI) And VarAng < 0)) Then
                            Continua = False

                        End If

                    Next


                    ' If Pt1 is left of every segment, the point goes 10 units left of the first
                    ' segment's midpoint. Otherwise the segment is reversed, which gives the
                    ' matching point on the right.
                    If Continua = True Then
                        Tmp = CalculatePoint(Ptx, Pty, D1, 10)

                    Else
                        Tmp = CalculatePoint(Pty, Ptx, D1, 10)
                    End If
                    RetP(1) = Tmp
                Else
                    ' Open polylines skip the side test: the point lies 200 units left of the
                    ' first segment's midpoint.
                    RetP(1) = GetOPoint(SEnbl, 1, 200)
                End If

                Debug.Print("End_Baseline: " & Now.ToString)

                Return RetP
            Else
                RetP(0) = Nothing
                Return RetP

            End If
        Catch ex As Exception
            RetP(0) = Nothing
            Return RetP
        End Try

    End Function

    ''' <summary>
    ''' Starts on the first segment, at its midpoint for Mode 1, its second vertex for Mode 3, or
    ''' its first vertex for any other Mode. It then moves Dist2 to the left of the segment
    ''' direction.
    ''' </summary>
    Private Function GetOPoint(ByVal Nam As Object, ByVal Mode As Integer, ByVal Dist2 As Double) As Object

        Dim Des As Double
        Dim Pty(), Ptx() As Double
        Dim PtAppo() As Double

        PtAppo = Nam.Coordinates

        ReDim Pty(2), Ptx(2)

        Ptx(0) = PtAppo(0)
        Ptx(1) = PtAppo(1)
        Ptx(2) = 0

        Pty(0) = PtAppo(2)
        Pty(1) = PtAppo(3)
        Pty(2) = 0

        Des = 0
        If Mode = 1 Then
            Des = DistanceBtween2Points(Ptx, Pty) / 2
        ElseIf Mode = 2 Then
            Des = 0
        ElseIf Mode = 3 Then
            Des = DistanceBtween2Points(Ptx, Pty)
        End If

        Return CalculatePoint(Ptx, Pty, Des, Dist2)

    End Function

    ''' <summary>
    ''' Euclidean distance over Point1's coordinates; Point2 needs at least as many. (0,0,0) and
    ''' (3,4,0) give 5.
    ''' </summary>
    Friend Function DistanceBtween2Points(ByVal Point1() As Double, ByVal Point2() As Double) As Double

        Dim SumVal As Double = 0
        Dim i As Integer

        For i = 0 To (Point1.Length - 1)

            SumVal = SumVal + (Point1(i) - Point2(i)) ^ 2

        Next

        Return Math.Sqrt(SumVal)

    End Function

    ''' <summary>
    ''' Moves DistX from Pt1 toward Pt2, then DistY perpendicular to the left, but only when DistY
    ''' is positive. Z comes from Pt1, and all values are rounded to 4 decimals. For example,
    ''' Pt1=(0,0,0), Pt2=(10,0,0), DistX 5, DistY 10 gives (5,10,0); with the two points swapped it
    ''' gives (5,-10,0).
    ''' </summary>
    Private Function CalculatePoint(ByVal Pt1() As Double, ByVal Pt2() As Double, ByVal DistX As Double, ByVal DistY As Double) As Object

        Dim Px, Py, Pz As Double
        Dim Pt4() As Double
        Dim ang As Double

        ang = Common.AcDoc.Utility.AngleFromXAxis(Pt1, Pt2)

        Py = DistX * Math.Sin(ang)

        Px = DistX * Math.Cos(ang)

        If (DistY > 0) Then
            Px = Px - (DistY * Math.Sin(ang))

            Py = Py + (DistY * Math.Cos(ang))
        End If

        Pz = 0
        If Pt1.Length > 2 Then Pz = Pt1(2)

        ReDim Pt4(2)
        Pt4(0) = Math.Round(Px + Pt1(0), 4)
        Pt4(1) = Math.Round(Py + Pt1(1), 4)
        Pt4(2) = Math.Round(Pz, 4)

        Return Pt4

    End Function

    ''' <summary>
    ''' Appends one entity per Vl value, each made from ObjList(0): an offset, or a copy when the
    ''' value is within 0.001 of zero. With only the base in ObjList and Vl={0,1.5}, the list ends
    ''' as base, copy, 1.5 offset.
    ''' </summary>
    Friend Function Pside(ByVal ObjList As ArrayList, ByVal Vl() As Double, ByVal PtOffset As Object, Optional ByVal Hl() As Integer = Nothing) As ArrayList

        Dim Spx, i As Integer
        Dim Nam As ZWCAD.ZcadLWPolyline

        ' The minus here and the plus in Finally cancel, so the original OSMODE is restored even
        ' after an error.
        Spx = Common.AcDoc.GetVariable("OSMODE")
        Spx = Spx - 1

        Try
            Common.AcDoc.SetVariable("OSMODE", 0)

            For i = 0 To Vl.Length - 1

                If (Math.Abs(Vl(i)) > 0.001) Then
                    Nam = Offset(ObjList(0), Vl(i), PtOffset)
                Else
                    Nam = ObjList(0).Copy
                End If

                ObjList.Add(Nam)

                ' ObjList(i + 1) is the entity just added only when ObjList held one entity on
                ' entry. Hl needs an entry for each Vl value: 0 selects LayHidd, anything else
                ' LayEdge.
                If Not (Hl Is Nothing) Then
                    If (Hl(i) = 0) Then
                        ObjList(i + 1).Layer = LayHidd
                    Else
                        ObjList(i + 1).Layer = LayEdge
                    End If
                End If

            Next


        Catch ex As Exception

        Finally
            Common.AcDoc.SetVariable("OSMODE", Spx + 1)

        End Try

        ' Errors are swallowed, so the list may hold fewer new entities than Vl has values.
        Return ObjList

    End Function

    ''' <summary>
    ''' Offsets by -Dist first, compares the result's first vertex with a target, and redoes the
    ''' offset with +Dist when it lands on the wrong side. It returns the first resulting entity.
    ''' </summary>
    Friend Function Offset(ByVal Obj1 As Object, ByVal Dist As Double, Optional ByVal Poffset As Object = Nothing) As Object

        Dim Obj2, Op1 As Object
        Dim Pty(), Ptx(), Ptxx(), Ptyy(), Op() As Double
        Dim PtAppo(), PtAppo1() As Double
        Dim Discy, Discx, Sened, SenedTo, AngInf, Angsup As Double
        Dim Continua, SideNew As Integer


        Obj2 = Obj1.Offset(Dist * -1)
        PtAppo = Obj2(0).Coordinates
        PtAppo1 = Obj1.Coordinates
        ReDim Pty(2), Ptx(2), Ptxx(2), Ptyy(2), Op(2)

        Ptx(0) = PtAppo(0)
        Ptx(1) = PtAppo(1)
        Ptx(2) = 0

        Pty(0) = PtAppo(2)
        Pty(1) = PtAppo(3)
        Pty(2) = 0

        If (Poffset Is Nothing) Then
            ' Without Poffset, the target is Obj1's first vertex moved |Dist| to the left of its
            ' first segment.
            Op1 = GetOPoint(Obj1, 2, Math.Abs(Dist))
        Else
            Op1 = Poffset
        End If

        Op(0) = Op1(0)
        Op(1) = Op1(1)
        Op(2) = Op1(2)

        If (Poffset Is Nothing) Then
            ' For positive Dist the trial is kept only within 0.001 of the target. For negative
            ' Dist it is redone only when Discx exceeds 2·|Dist|, which Dist*-2 equals there, by
            ' over 0.001.
            Discx = DistanceBtween2Points(Ptx, Op)
            If Dist < 0 Then
                If (Discx - Dist * -2 > 0.001) Then
                    Obj2(0).Delete()
                    Obj2 = Obj1.Offset(Dist)
                End If
            Else
                If (Discx > 0.001 And Dist > 0) Then
                    Obj2(0).Delete()
                    Obj2 = Obj1.Offset(Dist)
                End If
            End If

        Else

            Ptxx(0) = PtAppo1(0)
            Ptxx(1) = PtAppo1(1)
            Ptxx(2) = 0

            Ptyy(0) = PtAppo1(2)
            Ptyy(1) = PtAppo1(3)
            Ptyy(2) = 0


            ' Both the offset's first vertex and Poffset are classified against Obj1's first
            ' segment by the same right-side angle test used in TelvovanBaseline.
            SenedTo = Common.AcDoc.Utility.AngleFromXAxis(Ptxx, Ptx)

            Angsup = Common.AcDoc.Utility.AngleFromXAxis(Ptxx, Ptyy)

            AngInf = Common.AcDoc.Utility.AngleFromXAxis(Ptxx, Op)

            Sened = AngInf - Angsup
            Discy = SenedTo - Angsup

            Continua = 0
            SideNew = 0


            If Sened > Math.PI Or (Sened > -Math.PI And Sened < 0) Then
                Continua = 1
            End If


            If Discy > Math.PI Or (Discy > -Math.PI And Discy < 0) Then
                SideNew = 1
            End If

            ' Differing sides trigger a redo with +Dist, so the result follows Poffset's side
            ' whatever the sign of Dist.
            If SideNew <> Continua Then
                Obj2(0).Delete()
                Obj2 = Obj1.Offset(Dist)
            End If

        End If

        Obj2(0).Update()

        Return Obj2(0)

    End Function

    ''' <summary>
    ''' Returns the vertical part of the distance from corner Pi2 to the centre of a circle tangent
    ''' to both segments, minus the radius. It returns 0 when that is under 0.01 or an error occurs.
    ''' </summary>
    Private Function Diff_Ble(ByVal Pi1() As Double, ByVal Pi2() As Double, ByVal Pi3() As Double, ByVal Inside As Integer, ByVal VerPt() As Double, ByVal PtStart() As Double, ByVal ValRad As Double, ByVal Thick As Double) As Double
        Dim Tp As Boolean = False
        Dim Bsup, AltP, AngIn, AngOut, Diff As Double
        Dim Altezza1, TotHt, Altezza, AngTot As Double
        Try

            AngIn = Common.AcDoc.Utility.AngleFromXAxis(Pi2, Pi1)

            AngOut = Common.AcDoc.Utility.AngleFromXAxis(Pi2, Pi3)

            AngTot = AngIn - AngOut

            ' AngOut + Diff is the bisector direction, and the radius over sin(Diff) is the
            ' distance from the vertex to the tangent circle's centre.
            Diff = AngTot / 2

            Altezza = AngOut - AngIn

            ' The counter-clockwise turn from the direction back to Pi1 to the outgoing direction,
            ' brought into 0..2π.
            If Altezza < 0 Then Altezza = (2 * Math.PI) + Altezza

            Altezza1 = 0
            ' The radius is ValRad + Thick when Inside is 0 and the turn is at least π, or when
            ' Inside is non-zero and the turn is under π. Otherwise it is ValRad.
            If Inside = 0 Then Tp = True
            If Tp = False And Altezza < Math.PI Then Altezza1 = ValRad + Thick
            If Tp = False And Altezza >= Math.PI Then Altezza1 = ValRad
            If Tp = True And Altezza >= Math.PI Then Altezza1 = ValRad + Thick
            If Tp = True And Altezza < Math.PI Then Altezza1 = ValRad

            TotHt = Altezza1 / Math.Sin(Diff)

            Dim PtAlt As Double = Math.PI - (AngOut + Diff)

            ' Because sin(π−x)=sin(x), this is TotHt times the sine of the bisector. For example,
            ' Pi1=(-10,10), Pi2=(0,0), Pi3=(10,10), Inside 1, ValRad 2 give a turn of 3π/2 and
            ' radius 2. TotHt is then ≈2.828 and the result ≈0.828.
            Altezza = TotHt * Math.Sin(PtAlt)
            AltP = Altezza

            If Altezza < 0 Then Altezza = Altezza * -1

            Bsup = Altezza - Altezza1

            ' Negative values also fall under 0.01, so the result is never negative.
            If Bsup < 0.01 Then Bsup = 0

            Return Bsup


        Catch ex As Exception
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' For each vertex of the flat x,y list Pl, returns Ptk1 minus its y. Inner vertices are also
    ''' adjusted by Diff_Ble's corner value; the first and last vertices get no adjustment.
    ''' </summary>
    Friend Function Ltdef_Ble(ByVal Pl() As Double, ByVal Ptk1 As Double, ByVal Inside As Integer, ByVal VerPt() As Double, ByVal ValRad As Double, ByVal Thick As Double) As Double()

        Dim Nvert As Integer
        Dim i As Integer
        Dim Pti1, Pti2, Pti3 As Double()
        Dim BaseSup As Double
        Dim Contr() As Double
        Dim ContNext As Double
        Dim PtStart() As Double
        ReDim Contr(0), Pti2(2), Pti3(2)
        Nvert = Pl.Length / 2

        ContNext = Pl(1)

        Pti1 = {Math.Round(Pl(0), 6), Math.Round(Pl(1), 6), 0}

        BaseSup = 0


        Dim pp As Double
        Dim p As Double = 0
        Dim pt As Double = 0

        ReDim PtStart(0 To Pti1.Length - 1)

        For m As Integer = 0 To Pti1.Length - 1
            PtStart(m) = Pti1(m)
        Next

        Contr(0) = 0
        If Ptk1 - ContNext <> 0 Then Contr(0) = Ptk1 - ContNext
        For i = 1 To Nvert - 1
            pt = Math.Round(Pl(i * 2 + 1), 6)
            Pti2 = {Math.Round(Pl(i * 2), 6), pt, 0}
            BaseSup = 0
            If i < Nvert - 1 Then
                p = Math.Round(Pl((i + 1) * 2 + 1), 6)
                Pti3 = {Math.Round(Pl((i + 1) * 2), 6), p, 0}
                BaseSup = Diff_Ble(Pti1, Pti2, Pti3, Inside, VerPt, PtStart, ValRad, Thick)
                ' The correction is subtracted when the next vertex is higher or equal, and added
                ' when it is lower.
                If p < pt Then BaseSup = BaseSup * -1
            End If
            ' This reduces to Ptk1 - pt - BaseSup. Pl={0,0, 10,-10, 20,0}, Ptk1 5, Inside 1,
            ' ValRad 2 give ≈{5, 14.172, 5}.
            pp = ContNext - pt - BaseSup + Contr(0)
            ReDim Preserve Contr(0 To i)
            Contr(i) = pp

            ' The current vertex becomes the previous one for the next corner.
            For m As Integer = 0 To Pti1.Length - 1
                Pti1(m) = Pti2(m)
            Next

        Next

        Return Contr

    End Function


End Module
