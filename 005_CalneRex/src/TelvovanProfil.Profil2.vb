' Draws a steel profile along a base polyline from a set of profile dimensions, type code and
' arrangement codes, or hands the same values to a Lisp command in head plate mode.
' TelvovanProfil3 only unpacks a positional ArrayList into the arguments of TelvovanProfil2, which
' does the work. That function first fills zero dimensions from their partners and turns
' ATTR1/ATTR2 into the module-level codes ATT1 and ATT2. It then sets up the material layers and
' picks a base line. Finally it either passes the line and its copy through a type-specific Ltdef_
' routine into CutP, or sends Lisp variables and TELVOVAN_KP. Several module-level fields (ZHO,
' ZO, NH1, Gelander, KopfPl, ATT1, ATT2, Bp and the Lay names) are written on each call.
Option Explicit On
Imports ZWCAD
Imports System.Runtime.InteropServices

Partial Module TelvovanProfil
#Region "Dim Forms Public"

#End Region

#Region "Dim Forms Private"

    '----Layer Profil-
#End Region

    ''' <summary>
    ''' Positions 0 to 18 of the list map one-to-one onto the arguments of TelvovanProfil2, and the
    ''' result is discarded. A list with fewer than 19 elements, or a non-numeric entry in a numeric
    ''' slot, fails the implicit conversion and ends in the message box without drawing.
    ''' </summary>
    Public Sub TelvovanProfil3(ArrList As ArrayList)
        Try
            Dim BE As String = ArrList(0).ToString
            Dim NH As String = ArrList(1).ToString
            Dim TY As String = ArrList(2).ToString
            Dim PH As Double = ArrList(3)
            Dim PB As Double = ArrList(4)
            Dim TS As Double = ArrList(5)
            Dim TF As Double = ArrList(6)
            Dim RA As Double = ArrList(7)
            Dim ATTR1 As Integer = ArrList(8)
            Dim ATTR2 As Integer = ArrList(9)
            Dim MAT As String = ArrList(10).ToString
            Dim SCH As String = ArrList(11).ToString
            Dim TXT As String = ArrList(12).ToString
            Dim EX As String = ArrList(13).ToString
            Dim W1 As Integer = ArrList(14)
            Dim W2 As Integer = ArrList(15)
            Dim W3 As Integer = ArrList(16)
            Dim FLI As Double = ArrList(17)
            Dim FRE As Double = ArrList(18)
            TelvovanProfil2(BE, NH, TY, PH, PB, TS, TF, RA, ATTR1, ATTR2, MAT, SCH, TXT, EX, W1, W2, W3, FLI, FRE)

        Catch ex As Exception
            MsgBox("TELVOVANProfile-3: " & Err.Description, vbSystemModal)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns the list from CutP. It returns Nothing when no drawing is open, no base line is
    ''' picked or ATT1 stays below 4. In head plate mode it returns an empty ArrayList, because
    ''' SList is never filled on that path.
    ''' </summary>
    Function TelvovanProfil2( _
                         ByVal BE As String, _
                         ByVal NH As String, _
                         ByVal TY As String, _
                         ByVal PH As Double, _
                         ByVal PB As Double, _
                         ByVal TS As Double, _
                         ByVal TF As Double, _
                         ByVal RA As Double, _
                         ByVal ATTR1 As Integer, _
                         ByVal ATTR2 As Integer, _
                         ByVal MAT As String, _
                         ByVal SCH As String, _
                         ByVal TXT As String, _
                         ByVal EX As String, _
                         Optional ByVal W1 As Integer = 0, _
                         Optional ByVal W2 As Integer = 0, _
                         Optional ByVal W3 As Integer = 0, _
                         Optional ByVal FLI As Double = 0, _
                         Optional ByVal FRE As Double = 0, _
                         Optional ByVal PtList() As Double = Nothing, _
                         Optional ByVal PtList2() As Double = Nothing, _
                         Optional ByVal BaseObject As Object = Nothing, _
                         Optional ByVal Pto As Object() = Nothing, _
                         Optional Dyn As Boolean = True) As ArrayList

        Debug.Print("Start_TELVOVANProfil2: " & Now.ToString)

        Dim HE As Double = PB / 2

        ' These module-level values are reset on every call, so nothing from an earlier profile
        ' carries over.
        ZHO = 0
        ZO = 0

        NH1 = NH

        Dim LayCur As String
        Dim ObjList As New ArrayList
        Dim Obj1 As ZcadLWPolyline
        Dim Obj2 As ZcadLWPolyline

        Dim SList As New ArrayList

        Dim APto As Object
        Dim AWk As Object

        Dim Layer As ZcadLayer

        Dim LayerNew As ZcadLayer 'Profil

        ' CheckMat may replace MAT, and every layer name built below uses the replaced value.
        MAT = CheckMat(MAT)

        Dim SORT1 As Integer


        ' A zero TS becomes 2 only for the eight listed type codes. Other types keep 0 here and
        ' take TF further down.
        Select Case TS
            Case 0
                If TY = "R" Then TS = 2
                If TY = "O" Then TS = 2
                If TY = "HS" Then TS = 2
                If TY = "US" Then TS = 2
                If TY = "ZH" Then TS = 2
                If TY = "UH" Then TS = 2
                If TY = "HH" Then TS = 2
                If TY = "LX" Then TS = 2

        End Select

        ' Each missing dimension is taken from its partner, so PB=0 with PH=100 gives PB=100, and
        ' TY="I" with TS=0 and TF=8 gives TS=8. If both of a pair are zero, both stay zero.
        If PB = 0 Then PB = PH

        If TF = 0 Then TF = TS
        If PH = 0 Then PH = PB
        If TS = 0 Then TS = TF


        ' AcadInit must run before any use of AcDoc. Returning here leaves the drawing settings
        ' untouched.
        AcadInit()
        If Acad Is Nothing Then Return Nothing 'keine AutoCAD Zeichnung


        ' The old SORTENTS value only chooses which of the two values is written, and it is not
        ' restored before returning; the same holds for CMDECHO.
        SORT1 = AcDoc.GetVariable("SORTENTS")

        If SORT1 > 95 Then
            AcDoc.SetVariable("SORTENTS", 99)
        Else
            AcDoc.SetVariable("SORTENTS", 3) 'alle negativ
        End If

        AcDoc.SetVariable("CMDECHO", 0)

        ' The copy Obj2 is put on TELVOVAN_DEF below, so the layer must exist and be on and thawed
        ' before that.
        If CheckLayer("TELVOVAN_DEF", AcDoc, False) Then
            Layer = AcDoc.Layers.Item("TELVOVAN_DEF")
            Layer.LayerOn = True
            Layer.Freeze = False
        Else
            ' A newly created TELVOVAN_DEF layer is made non-plottable, so the copy placed on it
            ' does not print.
            LayerNew = AcDoc.Layers.Add("TELVOVAN_DEF")
            LayerNew.color = 43
            LayerNew.Plottable = False

        End If

        ' W1 is filled from W2 first and then from W3, and the donor is zeroed. W1=0, W2=0, W3=5
        ' gives W1=5, W3=0. W1=0, W2=4, W3=5 gives W1=4, W2=0, and W3 stays 5.
        If W1 = 0 And W2 > 0 Then
            W1 = W2
            W2 = 0
        End If

        If W1 = 0 And W3 > 0 Then
            W1 = W3
            W3 = 0
        End If

        ' USERI5 works as a one-shot flag: it is read here and reset to 0 just below. A value of 2
        ' switches on head plate mode, and since it also sets Gelander to 1, ATTR2 is forced to 1.
        Gelander = AcDoc.GetVariable("USERI5")
        If Gelander = 2 Then
            Gelander = 1
            KopfPl = 1
        Else
            KopfPl = 0
        End If
        If Gelander = 1 Then
            ATTR2 = 1
        End If

        AcDoc.SetVariable("USERi5", 0)

        ' ATT2 is decided before a zero ATTR1 is raised to 1, so ATTR1=0 yields ATT2=0 and then
        ' acts like ATTR1=1.
        If ATTR1 > 4 Then
            ATT2 = 1
        Else
            ATT2 = 0
        End If


        If ATTR1 = 0 Then ATTR1 = 1

        ' With ATTR2=0, ATTR1 only reaches ATT1 values of 0 to 3, all of which end the call below.
        ' With ATTR2 set, the pairs 1/5, 3/7, 2/6 and 4/8 give 4, 5, 6 and 7. Values outside 1 to
        ' 8 leave ATT1 at 0. Example: ATTR1=7, ATTR2=1 gives ATT2=1 and ATT1=5.
        ATT1 = 0
        If ATTR2 = 0 Then
            If ATTR1 = 2 Or ATTR1 = 6 Then ATT1 = 1 '2 Pro
            If ATTR1 = 3 Or ATTR1 = 7 Then ATT1 = 2 '3 Pro
            If ATTR1 = 4 Or ATTR1 = 8 Then ATT1 = 3 '4Profil

        Else

            'ATT1=4 bis7


            If ATTR1 = 1 Or ATTR1 = 5 Then ATT1 = 4 'Einzel
            If ATTR1 = 2 Or ATTR1 = 6 Then ATT1 = 6 '2-2Profil
            If ATTR1 = 3 Or ATTR1 = 7 Then ATT1 = 5 '3-1Profil
            If ATTR1 = 4 Or ATTR1 = 8 Then ATT1 = 7 '4 Profil
        End If 'ATTR2=0

        APto = Nothing
        Obj1 = Nothing
        Obj2 = Nothing

        If ATT1 < 4 Then
            MsgBox("No Function", vbSystemModal)
            Return Nothing
        End If
        ' In head plate mode no base line is chosen and Obj1 stays Nothing, which is why the
        ' drawing branch further down also requires KopfPl=0.
        If KopfPl = 0 Then

            ' Base line source by priority: PtList makes a new polyline, then BaseObject, then
            ' TelvovanBaseline; Nothing in its element 0 ends the call without drawing.
            If Not PtList Is Nothing Then
                Obj1 = AcDoc.ModelSpace.AddLightWeightPolyline(PtList)
                APto = GetOPoint(Obj1, 1, 200)

            Else
                If BaseObject Is Nothing Then
                    AWk = TelvovanBaseline()
                    ' TelvovanBaseline returns a pair: element 0 is the polyline and element 1 the
                    ' point used as APto.
                    If AWk(0) Is Nothing Then
                        Return Nothing
                    End If

                    Obj1 = AWk(0)
                    APto = AWk(1)

                Else
                    Obj1 = BaseObject
                    APto = GetOPoint(Obj1, 1, 200)

                End If
            End If
        End If


        ' A passed Pto overrides whichever point the base line gave.
        If Pto IsNot Nothing Then
            APto = Pto

        End If


        ' Only the second line of mbp_profil.ini is checked, and only "1" sets Bp. If the file is
        ' missing, has one line or holds anything else, Bp keeps its previous value; only a read
        ' error resets it to 0.
        Dim FName As String
        FName = AppPath & "\mbp_profil.ini"
        If IO.File.Exists(FName) Then
            Try

                Using MyReader1 As New IO.StreamReader(FName)
                    Dim line As String = ""
                    Dim i As Integer

                    For i = 0 To 1
                        line = MyReader1.ReadLine
                    Next i
                    If line = "1" Then Bp = 1
                    MyReader1.Close()

                End Using

            Catch ex1 As Exception
                Bp = 0
            End Try
        End If

        LayCur = AcDoc.GetVariable("CLAYER")

        ' The eight layer names are MAT plus a suffix; MAT "ST", for instance, gives ST_CONT,
        ' ST_EDGE and so on. Missing layers get special handling only in two cases: _MAT_HIDD is
        ' created with the HIDDEN linetype, and a missing _DOTS layer falls back to the _CENT
        ' name.
        LayCont = MAT & "_CONT" 'Schnitt Global
        LayEdge = MAT & "_EDGE"
        LayHidd = MAT & "_HIDD" 'Verdeckt Global fur I-Profil
        LayMat = MAT & "_MAT_HIDD" 'Masse verdeckt Global
        LayHatch = MAT & "_HATCH"
        LayText = MAT & "_TEXT"
        LayCent = MAT & "_CENT"
        LayDots = MAT & "_DOTS" 'Punktieren

        CheckLayer(LayCont, AcDoc, False)
        CheckLayer(LayEdge, AcDoc, False)
        CheckLayer(LayHidd, AcDoc, False) ' Verdeckt Global
        If Not CheckLayer(LayMat, AcDoc, False) Then CreateLayer(LayMat, "HIDDEN", 9, True)
        CheckLayer(LayHatch, AcDoc, False)
        CheckLayer(LayText, AcDoc, False)
        CheckLayer(LayCent, AcDoc, False)
        If Not CheckLayer(LayDots, AcDoc, False) Then LayDots = LayCent


        If ATT1 < 4 Then
            MsgBox("No Function", vbSystemModal)
            Return Nothing
        End If

        ' Obj1 must be set on this path. The original is moved to layer 0, and the copy is taken
        ' only after that change, so both start from the same state before the copy goes to
        ' TELVOVAN_DEF.
        If ATT1 > 3 And KopfPl = 0 Then
            Dim Coord() As Double = Obj1.Coordinates
            Dim Pt(), Pt1() As Double
            Dim Pt3(), Pt4() As Double
            ReDim Pt(1), Pt1(1)
            ReDim Pt3(2), Pt4(2)

            Pt(0) = Coord(0)
            Pt(1) = Coord(1)
            Pt1(0) = Coord(UBound(Coord))
            Pt1(1) = Coord(UBound(Coord) - 1)
            Dim Off As Double = PH + 40

            If Pt(0) < Pt1(0) Then
                Pt3(0) = Pt(0) - Off
                Pt4(0) = Pt1(0) + Off
            Else
                Pt3(0) = Pt1(0) - Off
                Pt4(0) = Pt(0) + Off
            End If

            If Pt(1) < Pt1(1) Then
                Pt3(1) = Pt(1) - Off
                Pt4(1) = Pt1(1) + Off
            Else
                Pt3(1) = Pt1(1) - Off
                Pt4(1) = Pt(1) + Off
            End If
            Pt3(2) = 0 '0
            Pt4(2) = 0
            'Polyline
            Obj1.Layer = "0"
            Obj1.Update()
            Obj2 = Obj1.Copy
            Obj2.Layer = "TELVOVAN_DEF"
            Obj2.Linetype = "ByBlock"
            Obj2.Update()

            ObjList.Add(Obj1)
            ObjList.Add(Obj2)

            ' Several codes share a routine: I/IO, T/TO, L/LO/LK, U/UO/UK, US/UH and R/O. F, VKT
            ' and RND all use Ltdef_f, and only RND and O pass TY on. An unlisted TY leaves
            ' ObjList as just the two polylines, and CutP still runs on them.
            Select Case TY
                Case "I"
                    ObjList = Ltdef_i(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "IO"
                    ObjList = Ltdef_i(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "T"
                    ObjList = Ltdef_t(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "TO"
                    ObjList = Ltdef_t(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "F"
                    ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto, "")

                Case "L"
                    ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "LO"
                    ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "U"
                    ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "UO"
                    ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "R"
                    ObjList = Ltdef_r(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto, "")

                Case "O"
                    ObjList = Ltdef_r(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto, TY)

                Case "RND"
                    ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto, TY)

                Case "VKT"
                    ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto, "")

                Case "Z"
                    ObjList = Ltdef_z(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "HS"
                    ObjList = Ltdef_h(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "US"
                    ObjList = Ltdef_uh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "LK"
                    ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "UK"
                    ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "ZH"
                    ObjList = Ltdef_zh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "UH"
                    ObjList = Ltdef_uh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "HH"
                    ObjList = Ltdef_hh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

                Case "LX"
                    ObjList = Ltdef_lx(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, APto)

            End Select


            ' ATT2=1 (ATTR1 from 5 to 8) cuts by PB, otherwise by PH. For example, ATTR1=6 with
            ' PB=100 and PH=200 gives CutL=100.
            Dim CutL As Double = 0
            If ATT2 = 1 Then
                CutL = PB
            Else
                CutL = PH
            End If

            Debug.Print("Start_CutP: " & Now.ToString)

            ' ATT1 and ATT2 reach CutP as strings, together with the edge layer, NH, PtList2 and
            ' Dyn. Its returned list becomes the function result.
            SList = CutP(ObjList, "", "", CutL, ATT1.ToString, ATT2.ToString, LayEdge, NH, PtList2, "PR", Dyn)
            Debug.Print("End_CutP: " & Now.ToString)

        ElseIf KopfPl = 1 Then
            ' Head plate values are handed on as Lisp variables before TELVOVAN_KP runs.
            AcDoc.SendCommand("(setq TY """ & TY & """)" & vbCr)
            ' InvariantCulture keeps a period as the decimal separator, so 12.5 reaches Lisp as a
            ' number even under a comma-decimal culture. The integer values below need no such
            ' formatting.
            AcDoc.SendCommand("(setq PB " & PB.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)
            AcDoc.SendCommand("(setq PH " & PH.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)
            AcDoc.SendCommand("(setq TS " & TS.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)
            AcDoc.SendCommand("(setq TF " & TF.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)
            AcDoc.SendCommand("(setq FLI " & FLI.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)
            AcDoc.SendCommand("(setq FRE " & FRE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" & vbCr)

            AcDoc.SendCommand("(setq ATT1 " & ATT1 & ")" & vbCr)
            AcDoc.SendCommand("(setq ATT2 " & ATT2 & ")" & vbCr)
            AcDoc.SendCommand("(setq W1 " & W1 & ")" & vbCr)
            AcDoc.SendCommand("(setq W2 " & W2 & ")" & vbCr)

            AcDoc.SendCommand("TELVOVAN_KP" & vbCr)

        End If


        Debug.Print("End_TELVOVANProfil2: " & Now.ToString)

        ' SList is still the empty list created at the start unless CutP ran.
        Return SList 'Schnitt


    End Function
End Module
