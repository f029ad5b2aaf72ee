' Draws a steel profile in BricsCAD along a polyline path. TelvovanProfil2 normalises the
' dimensions and attribute codes, gets or builds the path polyline and prepares layers named after
' the material. It then passes the path and a non-plotting definition copy to a type-specific
' Ltdef_ builder, whose result goes to CutP. TelvovanProfil3 is an entry point that unpacks a
' positional ArrayList into TelvovanProfil2's arguments. When the drawing variable USERI5 is 2, no
' geometry is built here: the values are pushed into LISP variables and the TELVOVAN_KP command is
' queued. Every TelvovanProfil2 call rewrites the module fields, so they hold the values of the
' last profile drawn.
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors


Partial Module TelvovanProfil


#Region "Modul Level Variables"

    'Profil
    Public Gelander As Integer 'Gelaender 'KopfPl
    ''' <summary>
    ''' Reset to 0 at the start of every TelvovanProfil2 call.
    ''' </summary>
    Dim ZO As Integer 'Zugangsrichtung
    ''' <summary>
    ''' Module-level copy of the NH argument from the last TelvovanProfil2 call, so it outlives the
    ''' call.
    ''' </summary>
    Dim NH1 As String
    'Layers
    Dim LayEdge As String
    ''' <summary>
    ''' Both names are rebuilt in each TelvovanProfil2 call from the checked material name plus a
    ''' fixed suffix ("_HATCH", "_TEXT").
    ''' </summary>
    Dim LayHatch As String
    Dim LayText As String
#End Region 'Modul Level Variables

#Region "Main"


#Region "telvovanProfil3"
    ''' <summary>
    ''' Unpacks 19 positional values (indices 0 to 18). PtList, PtList2, BaseObject and Pto are
    ''' passed as Nothing, so the path comes from TelvovanBaseline. An item that cannot convert to
    ''' its declared type throws and ends in the message box. The list returned by TelvovanProfil2
    ''' is discarded.
    ''' </summary>
    Public Sub TelvovanProfil3(ByVal ArrList As ArrayList)
        Try
            Dim BE As String, TY As String, NH As String
            Dim PH As Double, PB As Double, TS As Double, TF As Double, RA As Double
            Dim ATTR1 As Integer, ATTR2 As Integer
            Dim MAT As String, SCH As String, TXT As String, EX As String
            Dim W1 As Integer, W2 As Integer, W3 As Integer
            Dim FLI As Double, FRE As Double
            Dim Dyn As Boolean

            BE = ArrList(0).ToString
            TY = ArrList(1).ToString
            NH = ArrList(2).ToString
            PH = ArrList(3)
            PB = ArrList(4)
            RA = ArrList(5)
            TS = ArrList(6)
            TF = ArrList(7)
            ATTR1 = ArrList(8)
            ATTR2 = ArrList(9)
            MAT = ArrList(10).ToString
            SCH = ArrList(11).ToString
            TXT = ArrList(12).ToString
            EX = ArrList(13).ToString
            W1 = ArrList(14)
            W2 = ArrList(15)
            W3 = ArrList(16)
            FLI = ArrList(17)
            FRE = ArrList(18)

            ' Values are passed by position, so their order must follow the parameter list of
            ' TelvovanProfil2.
            TelvovanProfil2(BE, TY, NH, PH, PB, RA, TS, TF, ATTR1, ATTR2,
                      MAT, SCH, TXT, EX, W1, W2, W3, FLI, FRE, Nothing, Nothing,
                      Nothing, Nothing, True)
        Catch ex As Exception
            MsgBox("TELVOVANProfile-3: " & Err.Description, vbSystemModal + vbOKOnly)
        End Try

    End Sub
#End Region 'telvovanProfil3


#Region "telvovanProfil2"
    ''' <summary>
    ''' Returns the list produced by CutP, or an empty list when the head-plate branch runs. It
    ''' returns Nothing when the CAD application is unavailable, when the attribute code maps to no
    ''' drawing function, or when TelvovanBaseline supplies no polyline. PtList gives path vertices
    ''' as flat x,y pairs, BaseObject an existing polyline, and Pto overrides the base point.
    ''' </summary>
    Public Function TelvovanProfil2(ByVal BE As String, ByVal NH As String, ByVal TY As String,
                               ByVal PH As Double, ByVal PB As Double, ByVal TS As Double, ByVal TF As Double, ByVal RA As Double,
                               ByVal ATTR1 As Integer, ByVal ATTR2 As Integer,
                               ByVal MAT As String, ByVal SCH As String, ByVal TXT As String, ByVal EX As String,
                               Optional ByVal W1 As Integer = 0, Optional ByVal W2 As Integer = 0, Optional ByVal W3 As Integer = 0,
                               Optional ByVal FLI As Double = 0, Optional ByVal FRE As Double = 0,
                               Optional ByVal PtList As Double() = Nothing, Optional ByVal PtList2 As Double() = Nothing,
                               Optional ByVal BaseObject As Object = Nothing, Optional ByVal Pto As Object() = Nothing,
                               Optional ByVal Dyn As Boolean = True) As ArrayList
        Debug.Print("Start_TELVOVANProfil2: " & Now.ToString)
        Dim RetList As ArrayList
        Dim HalbB As Double = PB / 2
        ZHO = 0
        ZO = 0
        NH1 = NH
        Dim OldLayer As String
        Dim Pline As BricscadDb.AcadLWPolyline, PlineDef As BricscadDb.AcadLWPolyline
        Dim ObjList As New ArrayList
        RetList = New ArrayList
        MAT = CheckMat(MAT)
        Dim BasePt As Object

        'Standard-Wandstaerke fuer Hohlprofile
        If TS = 0 Then
            If TY = "R" Then TS = 2
            If TY = "O" Then TS = 2
            If TY = "HS" Then TS = 2
            If TY = "US" Then TS = 2
            If TY = "ZH" Then TS = 2
            If TY = "UH" Then TS = 2
            If TY = "HH" Then TS = 2
            If TY = "LX" Then TS = 2
        End If
        ' Missing width, height and thicknesses fall back on each other in this order. For
        ' example, TY "R" with PB 0, PH 60, TS 0 and TF 0 gives TS 2, PB 60 and TF 2. For an
        ' unlisted type with TS and TF both 0, both stay 0.
        If PB = 0 Then PB = PH
        If TF = 0 Then TF = TS
        If PH = 0 Then PH = PB
        If TS = 0 Then TS = TF

        AcadInit()
        If Common.Acad Is Nothing Then
            Return Nothing
        End If
        MyDoc = Common.AcDoc
        basInit.AcadActivate()

        ' SORTENTS above 95 is set to 99 and any other value to 3. CMDECHO 0 keeps the commands
        ' queued below from echoing on the command line.
        Dim SortEnts As Integer = MyDoc.GetVariable("SORTENTS")
        If SortEnts > 95 Then
            MyDoc.SetVariable("SORTENTS", 99)
        Else
            MyDoc.SetVariable("SORTENTS", 3)
        End If
        MyDoc.SetVariable("CMDECHO", 0)

        ' TELVOVAN_DEF holds the definition copy of the path. An existing layer is switched on and
        ' thawed so the copy shows; a new one is created in colour 43 and made non-plotting.
        If basLayertools.CheckLayer("TELVOVAN_DEF", MyDoc, False) Then
            Dim DefLayer As Object = MyDoc.Layers.Item("TELVOVAN_DEF")
            DefLayer.LayerOn = True
            DefLayer.Freeze = False
        Else
            Dim NewLayer As Object = MyDoc.Layers.Add("TELVOVAN_DEF")
            NewLayer.color = 43
            NewLayer.Plottable = False
        End If

        ' When W1 is 0, the first positive value of W2 or W3 moves into W1. For example, W1 0, W2
        ' 0 and W3 30 become W1 30 and W3 0. Only W1 and W2 are handed to TELVOVAN_KP.
        If W1 = 0 And W2 > 0 Then
            W1 = W2
            W2 = 0
        End If
        If W1 = 0 And W3 > 0 Then
            W1 = W3
            W3 = 0
        End If

        'Gelaender / KopfPl
        Gelander = MyDoc.GetVariable("USERI5")
        If Gelander = 2 Then
            Gelander = 1
            KopfPl = 1
        Else
            KopfPl = 0
        End If
        If Gelander = 1 Then ATTR2 = 1
        Common.AcDoc.SetVariable("USERi5", 0)

        ' ATTR1 codes 5 to 8 repeat codes 1 to 4 with ATT2 set to 1, which later makes the cut
        ' length PB instead of PH. An ATTR1 of 0 is treated as 1.
        If ATTR1 > 4 Then
            ATT2 = 1
        Else
            ATT2 = 0
        End If
        If ATTR1 = 0 Then ATTR1 = 1
        ATT1 = 0
        ' With ATTR2 at 0 the results are 0 to 3, and all of them stop at the "No Function" check,
        ' so only a nonzero ATTR2 draws. For example, ATTR1 7 with ATTR2 1 gives ATT2 1 and ATT1
        ' 5. An ATTR1 outside 1 to 8 leaves ATT1 at 0.
        If ATTR2 = 0 Then
            If ATTR1 = 2 Or ATTR1 = 6 Then ATT1 = 1
            If ATTR1 = 3 Or ATTR1 = 7 Then ATT1 = 2
            If ATTR1 = 4 Or ATTR1 = 8 Then ATT1 = 3
        Else
            If ATTR1 = 1 Or ATTR1 = 5 Then ATT1 = 4
            If ATTR1 = 2 Or ATTR1 = 6 Then ATT1 = 6
            If ATTR1 = 3 Or ATTR1 = 7 Then ATT1 = 5
            If ATTR1 = 4 Or ATTR1 = 8 Then ATT1 = 7
        End If

        BasePt = Nothing
        Pline = Nothing
        PlineDef = Nothing
        If ATT1 < 4 Then
            MsgBox("No Function", vbSystemModal)
            Return Nothing
        End If

        ' Path sources in priority order: PtList builds a new polyline in model space, then
        ' BaseObject is used, and otherwise TelvovanBaseline supplies both the polyline and the
        ' base point. The head-plate branch needs no polyline. A given Pto overrides the base
        ' point afterwards.
        If KopfPl = 0 Then
            If PtList IsNot Nothing Then
                Pline = MyDoc.ModelSpace.AddLightWeightPolyline(PtList)
                BasePt = GetOPoint(Pline, 1, 200)
            Else
                If BaseObject Is Nothing Then
                    Dim BaseLine As Object = TelvovanBaseline()
                    If BaseLine(0) Is Nothing Then Return Nothing
                    Pline = BaseLine(0)
                    BasePt = BaseLine(1)
                Else
                    Pline = BaseObject
                    BasePt = GetOPoint(Pline, 1, 200)
                End If
            End If
        End If
        If Pto IsNot Nothing Then BasePt = Pto

        ' Bp becomes 1 only when the second line of mbp_profil.ini is exactly "1". A read error
        ' sets it to 0, and a missing file or any other content leaves its previous value.
        Dim IniFile As String = basInit.AppPath & "\mbp_profil.ini"
        If IO.File.Exists(IniFile) Then
            Try
                Using Reader As New IO.StreamReader(IniFile)
                    Dim IniLine As String = ""
                    Dim LineNr As Integer
                    For LineNr = 0 To 1
                        IniLine = Reader.ReadLine()
                    Next
                    If IniLine = "1" Then Bp = 1
                    Reader.Close()
                End Using
            Catch exIni As Exception
                Bp = 0
            End Try
        End If

        ' The layer names derive from the material returned by CheckMat. LayMat is created with
        ' the HIDDEN linetype and colour 9 when it is missing. LayDots falls back to the
        ' centre-line layer when its own layer does not exist.
        OldLayer = MyDoc.GetVariable("CLAYER")
        LayCont = MAT & "_CONT"
        LayEdge = MAT & "_EDGE"
        LayHidd = MAT & "_HIDD"
        LayMat = MAT & "_MAT_HIDD"
        LayHatch = MAT & "_HATCH"
        LayText = MAT & "_TEXT"
        LayCent = MAT & "_CENT"
        LayDots = MAT & "_DOTS"
        basLayertools.CheckLayer(LayCont, MyDoc, False)
        basLayertools.CheckLayer(LayEdge, MyDoc, False)
        basLayertools.CheckLayer(LayHidd, MyDoc, False)
        If Not basLayertools.CheckLayer(LayMat, MyDoc, False) Then basLayertools.CreateLayer(LayMat, "HIDDEN", 9, True)
        basLayertools.CheckLayer(LayHatch, MyDoc, False)
        basLayertools.CheckLayer(LayText, MyDoc, False)
        basLayertools.CheckLayer(LayCent, MyDoc, False)
        If Not basLayertools.CheckLayer(LayDots, MyDoc, False) Then LayDots = LayCent

        If ATT1 < 4 Then
            MsgBox("No Function", vbSystemModal)
            Return Nothing
        End If

        If ATT1 > 3 And KopfPl = 0 Then
            Dim Coords As Double() = Pline.Coordinates
            Dim StartPt(1) As Double
            Dim EndPt(1) As Double
            Dim MinPt(2) As Double
            Dim MaxPt(2) As Double
            StartPt(0) = Coords(0)
            StartPt(1) = Coords(1)
            EndPt(0) = Coords(Coords.Length - 2)
            EndPt(1) = Coords(Coords.Length - 1)
            Dim Offs As Double = PH + 40
            If StartPt(0) < EndPt(0) Then
                MinPt(0) = StartPt(0) - Offs
                MaxPt(0) = EndPt(0) + Offs
            Else
                MinPt(0) = EndPt(0) - Offs
                MaxPt(0) = StartPt(0) + Offs
            End If
            If StartPt(1) < EndPt(1) Then
                MinPt(1) = StartPt(1) - Offs
                MaxPt(1) = EndPt(1) + Offs
            Else
                MinPt(1) = EndPt(1) - Offs
                MaxPt(1) = StartPt(1) + Offs
            End If
            MinPt(2) = 0
            MaxPt(2) = 0

            ' The path goes to layer "0" and its copy to TELVOVAN_DEF with a ByBlock linetype.
            ' Because ObjList is new, builders receive the path at index 0 and the copy at index
            ' 1.
            Pline.Layer = "0"
            Pline.Update()
            PlineDef = Pline.Copy()
            PlineDef.Layer = "TELVOVAN_DEF"
            PlineDef.Linetype = "ByBlock"
            PlineDef.Update()
            ObjList.Add(Pline)
            ObjList.Add(PlineDef)

            ' Dispatches on the type code, and several codes share one builder. Ltdef_f and
            ' Ltdef_r receive TY only for "O" and "RND", and an empty string otherwise. An unknown
            ' code leaves ObjList holding just the two polylines for CutP.
            If TY = "I" Then ObjList = Ltdef_i(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "IO" Then ObjList = Ltdef_i(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "T" Then ObjList = Ltdef_t(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "TO" Then ObjList = Ltdef_t(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "F" Then ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt, "")
            If TY = "L" Then ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "LO" Then ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "U" Then ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "UO" Then ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "R" Then ObjList = Ltdef_r(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt, "")
            If TY = "O" Then ObjList = Ltdef_r(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt, TY)
            If TY = "RND" Then ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt, TY)
            If TY = "VKT" Then ObjList = Ltdef_f(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt, "")
            If TY = "Z" Then ObjList = Ltdef_z(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "HS" Then ObjList = Ltdef_h(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "US" Then ObjList = Ltdef_uh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "LK" Then ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "UK" Then ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "ZH" Then ObjList = Ltdef_zh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "UH" Then ObjList = Ltdef_uh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "HH" Then ObjList = Ltdef_hh(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)
            If TY = "LX" Then ObjList = Ltdef_lx(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, BasePt)

            ' The cut length follows ATT2. For example, ATTR1 6 with PB 80 and PH 120 gives ATT2 1
            ' and CutLen 80. ATT1 and ATT2 are passed to CutP as strings.
            Dim CutLen As Double = 0
            If ATT2 = 1 Then
                CutLen = PB
            Else
                CutLen = PH
            End If
            Debug.Print("Start_CutP: " & Now.ToString)
            RetList = CutP(ObjList, "", "", CutLen, ATT1.ToString, ATT2.ToString, LayEdge, NH, PtList2, "PR", Dyn)
            Debug.Print("End_CutP: " & Now.ToString)
        Else
            ' Values reach TELVOVAN_KP as LISP globals. The invariant culture keeps a dot as the
            ' decimal separator whatever the system locale. TY is reduced to letters, digits and
            ' underscores so it cannot end the quoted string early. RetList stays empty in this
            ' branch.
            If KopfPl = 1 Then
                Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                Dim SafeTY As String = System.Text.RegularExpressions.Regex.Replace(TY, "[^A-Za-z0-9_]", "")
                MyDoc.SendCommand("(setq TY """ & SafeTY & """)" & vbCr)
                MyDoc.SendCommand("(setq PB " & PB.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq PH " & PH.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq TS " & TS.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq TF " & TF.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq FLI " & FLI.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq FRE " & FRE.ToString(Inv) & ")" & vbCr)
                MyDoc.SendCommand("(setq ATT1 " & CStr(ATT1) & ")" & vbCr)
                MyDoc.SendCommand("(setq ATT2 " & CStr(ATT2) & ")" & vbCr)
                MyDoc.SendCommand("(setq W1 " & CStr(W1) & ")" & vbCr)
                MyDoc.SendCommand("(setq W2 " & CStr(W2) & ")" & vbCr)
                ' All setq lines are queued before TELVOVAN_KP so the command finds every value
                ' set.
                MyDoc.SendCommand("TELVOVAN_KP" & vbCr)
            End If
        End If
        Debug.Print("End_TELVOVANProfil2: " & Now.ToString)
        Return RetList
    End Function
#End Region 'telvovanProfil2


#End Region 'Main

End Module
