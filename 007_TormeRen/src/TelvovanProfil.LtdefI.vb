' Builds the line list for a profile section. It turns section dimensions into an array of
' offsets, passes that array to Pside, and then restyles chosen entries of the returned list by
' setting their Layer to one of the module's layer-name fields. In most routines ATT2 = 1 lays the
' offsets out along PB and any other value lays them along PH, while ATT1 selects mirrored
' variants. Ltdef_lx, Ltdef_uh and Ltdef_zh only remap ATT1, swap FLI with FRE or set ZHO, then
' hand off, so each family's geometry lives in a single routine. The layer fields are only read
' here, so they need values before any of these routines runs.
Imports BrxMgd = Teigha.Runtime
Imports BrxDb = Teigha.DatabaseServices
Imports BrxGe = Teigha.Geometry
Imports BrxGi = Teigha.GraphicsInterface
Imports BrxEd = Teigha.EditorInput
Imports BrxBr = Teigha.BoundaryRepresentation

Imports TD = Autodesk.AutoCAD
Imports DB = Autodesk.AutoCAD.DatabaseServices
Imports GE = Autodesk.AutoCAD.Geometry
Imports GI = Autodesk.AutoCAD.GraphicsInterface
Imports ED = Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports TELVOVAN_Lib.TELVOVANGeometry
Imports Microsoft.VisualBasic.Information
Imports System.Runtime.InteropServices

Imports TELVOVAN_Lib
Imports TELVOVAN_Lib.MBASQLLite

Imports TormeRen.TELVOVANFunz
Imports TELVOVAN_Lib.TELVOVANFunz
Imports System.Windows.Forms


Partial Module TelvovanProfil


    ''' <summary>
    ''' Inside every function below, the parameters named ATT1 and ATT2 shadow these module fields,
    ''' so the routines read the values passed in, not these fields.
    ''' </summary>
    Private ATT1 As Integer
    Private ATT2 As Integer
    ''' <summary>
    ''' Layer names assigned to entries of the list that Pside returns, chosen per entry index in
    ''' each routine below.
    ''' </summary>
    Private LayHidd As String
    Private LayMat As String
    Private LayCent As String
    Private LayDots As String

#Region "TAGLIO - COMBINAZIONI"
    ''' <summary>
    ''' With ATT2 = 1 the offsets span PB, centred on PB/2. Example: PB=200, TS=10, FLI=20, FRE=30
    ''' gives DTOT=150 and Dist=[25,100,175,30,160,200]. With no FLI or FRE, DTOT stays TS and
    ''' Dist=[95,100,105,200]. With ATT2 not 1, the offsets run along PH as TF, PH/2, PH-TF.
    ''' </summary>
    Private Function Ltdef_i(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim DTOT As Double
        Dim Dist(3) As Double

        DTOT = TS

        If ATT2 = 1 Then
            If FLI > 0 Or FRE > 0 Then
                ' The extra pair of offsets is used only when the width left after FLI and FRE,
                ' halved, still exceeds TS. Example: (200-20-30)/2=75 > 10. Otherwise Dist keeps
                ' four values and ends at PB.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim Dist(5)
                    DTOT = PB - FLI - FRE
                    Dist(3) = FLI + TS 'TAGLIO STECCA
                    Dist(4) = PB - FRE - TS 'TAGLIO STECCA
                    Dist(5) = PB
                Else
                    Dist(3) = PB
                End If
            Else
                Dist(3) = PB
            End If
            ' DTOT is TS unless the six-value case replaced it, so entries 0 and 2 sit either TS
            ' or PB-FLI-FRE apart, symmetric about PB/2.
            Dist(0) = (PB - DTOT) / 2
            Dist(1) = PB / 2
            Dist(2) = Dist(0) + DTOT
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            ' Entries 2 to 4 of the result follow Dist(0) to Dist(2), so the two outer ones get
            ' LayHidd and the middle one gets LayCent.
            ObjList(2).Layer = LayHidd
            ObjList(3).Layer = LayCent
            ObjList(4).Layer = LayHidd
            ' Entries 5 and 6 are touched only when the list is long enough for them, which leaves
            ' the four-value case alone.
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat 'elimina staffa simmetrica
                ObjList(6).Layer = LayMat 'elimina staffa simmetrica
            End If
        Else
            ' When TS exceeds half of TF, FLI and FRE are zeroed, which forces the four-value Dist
            ' ending at PH.
            If TS > TF / 2 Then
                FLI = 0
                FRE = 0
            End If

            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim Dist(5)
                    Dist(3) = TS 'TAGLIO STECCA
                    Dist(4) = PH - TS 'TAGLIO STECCA
                    Dist(5) = PH
                Else
                    Dist(3) = PH
                End If
            Else
                Dist(3) = PH
            End If
            Dist(0) = TF
            Dist(1) = PH / 2
            Dist(2) = PH - TF
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat 'elimina staffa simmetrica
                ObjList(6).Layer = LayMat 'elimina staffa simmetrica
            End If
        End If


        Return ObjList

    End Function

    ''' <summary>
    ''' Builds a shorter Dist than Ltdef_i. With ATT2 = 0, Dist(0) is TF for ATT1 4 or 6 and PH-TF
    ''' otherwise, followed by PH or by TS, PH-TS, PH. With ATT2 not 0, the layout spans PB and is
    ''' offset from FLI or FRE depending on ATT1.
    ''' </summary>
    Private Function Ltdef_t(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim Dist(1) As Double
        Dim DTOT As Double

        If ATT2 = 0 Then
            If ATT1 = 4 Or ATT1 = 6 Then
                If TS > TF / 2 Then
                    FLI = 0
                    FRE = 0
                End If
                ' With ATT2 = 0, the extra TS and PH-TS offsets also need the halved remaining
                ' width to exceed TS. For example, PB=100, FLI=FRE=20 and TS=10 gives 30 > 10.
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim Dist(3)
                        Dist(1) = TS 'TAGLIO STECCA
                        Dist(2) = PH - TS 'TAGLIO STECCA
                        Dist(3) = PH
                    Else
                        Dist(1) = PH
                    End If
                Else
                    Dist(1) = PH
                End If
                Dist(0) = TF
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
                If ObjList.Count > 4 Then
                    ObjList(3).Layer = LayMat 'elimina staffa simmetrica
                    ObjList(4).Layer = LayMat 'elimina staffa simmetrica
                End If
            Else
                If TS > TF / 2 Then
                    FLI = 0
                    FRE = 0
                End If
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim Dist(3)
                        Dist(1) = TS 'TAGLIO STECCA
                        Dist(2) = PH - TS 'TAGLIO STECCA
                        Dist(3) = PH
                    Else
                        Dist(1) = PH
                    End If
                Else
                    Dist(1) = PH
                End If
                Dist(0) = PH - TF
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
                If ObjList.Count > 4 Then
                    ObjList(3).Layer = LayMat 'elimina staffa simmetrica
                    ObjList(4).Layer = LayMat 'elimina staffa simmetrica
                End If
            End If

        Else
            DTOT = TS
            ' Dist is resized to four values here because Dim gave only two. The six-value branch
            ' below enlarges it again.
            ReDim Dist(3)
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then

                    ReDim Dist(5)
                    DTOT = PB - FLI - FRE
                    ' ATT1 6 or 7 mirror the layout by measuring from FRE instead of FLI. Example:
                    ' PB=200, TS=10, FLI=20, FRE=30 gives Dist=[30,100,180,40,180,200], while
                    ' other ATT1 values give [20,100,170,30,160,200].
                    If ATT1 = 6 Or ATT1 = 7 Then
                        Dist(3) = FRE + TS 'TAGLIO STECCA
                        Dist(4) = PB - FLI - TS 'TAGLIO STECCA
                    Else
                        Dist(3) = FLI + TS 'TAGLIO STECCA
                        Dist(4) = PB - FRE - TS 'TAGLIO STECCA
                    End If
                    Dist(5) = PB
                Else
                    Dist(3) = PB
                End If
                If ATT1 = 6 Or ATT1 = 7 Then
                    Dist(0) = FRE
                Else
                    Dist(0) = FLI
                End If
            Else
                Dist(3) = PB
                ' Without FLI or FRE, entries 0 and 2 straddle the centre by TS/2 each. Example:
                ' PB=200, TS=10 gives 95 and 105.
                Dist(0) = (PB - TS) / 2
            End If
            Dist(1) = PB / 2
            Dist(2) = Dist(0) + DTOT
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            ' Only ATT1 5 and 7 give the outer entries LayHidd, while the centre entry gets
            ' LayCent for every ATT1 value.
            If ATT1 = 7 Or ATT1 = 5 Then
                ObjList(2).Layer = LayHidd
                ObjList(4).Layer = LayHidd
            End If
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat 'elimina staffa simmetrica
                ObjList(6).Layer = LayMat 'elimina staffa simmetrica
            End If

        End If
        Return ObjList

    End Function

    ''' <summary>
    ''' Draws a single midline plus an end, at half and full size along PB (ATT2 = 1) or PH. A zero
    ''' size falls back to the other dimension. TY "RND" styles entry 2 with LayCent, and any other
    ''' TY styles it with LayDots.
    ''' </summary>
    Private Function Ltdef_f(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset, Optional ByVal TY As String = "") As ArrayList
        Dim Dist(1) As Double

        If ATT2 = 1 Then
            If PB = 0 Then PB = PH
            Dist(0) = PB / 2
            Dist(1) = PB
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            If TY = "RND" Then
                ObjList(2).Layer = LayCent
            Else
                ObjList(2).Layer = LayDots
            End If

        Else
            If PH = 0 Then PH = PB
            Dist(0) = PH / 2
            Dist(1) = PH
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            If TY = "RND" Then
                ObjList(2).Layer = LayCent
            Else
                ObjList(2).Layer = LayDots
            End If
        End If

        Return ObjList

    End Function

    ''' <summary>
    ''' With ATT2 = 1, XX is PH/3.464 and Dist is XX, 3XX and 4XX. Example: PH=100 gives about
    ''' 28.87, 86.60 and 115.47. Otherwise it uses PH/2 and PH, and falls back to PB when PH is 0.
    ''' No layers are changed here.
    ''' </summary>
    Private Function Ltdef_6k(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim Dist(1) As Double
        Dim XX As Double

        If ATT2 = 1 Then
            ReDim Dist(2)
            If PB = 0 Then PB = PH
            XX = PH / 3.464
            Dist(0) = XX
            Dist(1) = XX * 3
            Dist(2) = XX * 4
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
        Else
            If PH = 0 Then PH = PB
            Dist(0) = PH / 2
            Dist(1) = PH
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
        End If

        Return ObjList

    End Function

    ''' <summary>
    ''' Mirrors ATT1 (4↔7, 5↔6) before calling Ltdef_l. With ATT2 = 1 it also sets ZHO to 2 for an
    ''' original 5 and to 1 for an original 6, so Ltdef_l can give entry 2 LayHidd. ZHO is reset to
    ''' 0 first so an earlier call cannot leak into this one.
    ''' </summary>
    Private Function Ltdef_lx(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim ATT1_SAVE As Integer
        ATT1_SAVE = ATT1
        ZHO = 0
        If ATT1_SAVE = 4 Then ATT1 = 7
        If ATT1_SAVE = 5 Then ATT1 = 6
        If ATT1_SAVE = 6 Then ATT1 = 5
        If ATT1_SAVE = 7 Then ATT1 = 4
        If ATT2 = 1 And ATT1_SAVE = 5 Then
            ZHO = 2
        ElseIf ATT2 = 1 And ATT1_SAVE = 6 Then
            ZHO = 1
        End If
        ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList

    End Function

    ''' <summary>
    ''' With ATT2 = 0, the offset side is chosen by ATT1 like Ltdef_t, but only FRE is checked for
    ''' the extra pair. With ATT2 not 0, it builds a five-value Dist whose last two offsets are 0
    ''' and PB.
    ''' </summary>
    Private Function Ltdef_l(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim DTOT As Double
        Dim Dist(1) As Double
        Dim POTE As Integer

        POTE = 0

        If ATT2 = 0 Then
            If TS > TF / 2 Then
                FLI = 0
                FRE = 0
            End If

            If ATT1 = 4 Or ATT1 = 6 Then
                If FRE > 0 Then
                    ' The test here uses PB-FRE only, unlike the FLI+FRE tests elsewhere in this
                    ' file.
                    If (PB - FRE) / 2 > TS Then
                        ReDim Dist(3)
                        Dist(1) = TS 'TAGLIO STECCA
                        Dist(2) = PH - TS 'TAGLIO STECCA
                        Dist(3) = PH
                    Else
                        Dist(1) = PH
                    End If
                Else
                    Dist(1) = PH
                End If
                Dist(0) = TF
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            Else
                If FRE > 0 Then
                    If (PB - FRE) / 2 > TS Then
                        ReDim Dist(3)
                        Dist(1) = TS 'TAGLIO STECCA
                        Dist(2) = PH - TS 'TAGLIO STECCA
                        Dist(3) = PH
                    Else
                        Dist(1) = PH
                    End If
                Else
                    Dist(1) = PH
                End If
                Dist(0) = PH - TF
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            End If

            ' Entries 3 and 4 exist only in the longer result, so they are checked by count before
            ' being restyled.
            If ObjList.Count > 4 Then
                ObjList(3).Layer = LayMat 'elimina staffa simmetrica
                ObjList(4).Layer = LayMat 'elimina staffa simmetrica
            End If

            If ATT1 = 4 Or ATT1 = 5 Then
                ObjList(2).Layer = LayHidd
            End If
        Else
            ' DTOT becomes PB-FRE when there is room for the extra offsets. Example: PB=200,
            ' TS=10, FLI=20, FRE=30 gives Dist=[170,10,160,0,200] for ATT1 4 or 5, and
            ' [30,40,190,0,200] for other ATT1 values, where Dist(0) is PB-DTOT.
            DTOT = TS ' parte sul tf variabile

            If ATT1 = 4 Or ATT1 = 5 Then
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        DTOT = PB - FRE ' parte sul tf variabile
                        ReDim Dist(4)
                        Dist(1) = TS 'TAGLIO STECCA

                        Dist(2) = PB - FRE - TS                 '<-ALTRA STECCA
                        Dist(3) = 0 ' parte sul tf variabile
                        Dist(4) = PB ' parte sul tf variabile
                    Else
                        Dist(1) = PB
                    End If
                Else
                    Dist(1) = PB
                End If

                Dist(0) = DTOT ' parte sul tf variabile
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            Else
                If FLI > 0 Or FRE > 0 Then

                    If (PB - FLI - FRE) / 2 > TS Then
                        DTOT = PB - FRE ' parte sul tf variabile
                        ReDim Dist(4)
                        Dist(1) = FRE + TS 'TAGLIO STECCA
                        Dist(2) = PB - TS 'TAGLIO STECCA
                        Dist(3) = 0 ' parte sul tf variabile
                        Dist(4) = PB ' parte sul tf variabile
                    Else
                        Dist(1) = PB
                    End If

                Else
                    Dist(1) = PB
                End If

                Dist(0) = PB - DTOT ' parte sul tf variabile
                ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            End If

            ' ZHO is a module value set by Ltdef_lx. A plain call through Ltdef_l sees whatever
            ' ZHO last held.
            If ZHO = 1 Or ZHO = 2 Then
                ObjList(2).Layer = LayHidd
            End If

            If ObjList.Count > 4 Then
                ObjList(3).Layer = LayMat 'elimina staffa simmetrica
                ObjList(4).Layer = LayMat 'elimina staffa simmetrica
                ' Entry 5 follows the final 0/PB pair of the five-value Dist and is given LayHidd.
                ObjList(5).Layer = LayHidd ' linea sul tf variabile
            End If

            If ATT1 = 5 Or ATT1 = 7 Then
                ObjList(2).Layer = LayHidd
            End If

        End If

        Return ObjList

    End Function

    ''' <summary>
    ''' Maps ATT1 4→6, 5→7, 6→5 and 7→4, and swaps FLI with FRE. Only these local copies change
    ''' before the call to Ltdef_u.
    ''' </summary>
    Private Function Ltdef_uh(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim ATT1_SAVE As Integer
        Dim SAV As Double
        ATT1_SAVE = ATT1
        If ATT1_SAVE = 4 Then ATT1 = 6
        If ATT1_SAVE = 5 Then ATT1 = 7
        If ATT1_SAVE = 6 Then ATT1 = 5
        If ATT1_SAVE = 7 Then ATT1 = 4
        SAV = FLI
        FLI = FRE
        FRE = SAV

        ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList

    End Function

    ''' <summary>
    ''' Uses only FRE. A FRE larger than PB is discarded first, so it cannot push offsets beyond the
    ''' section.
    ''' </summary>
    Private Function Ltdef_u(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim DTOT As Double
        Dim Dist(3) As Double


        If FRE > PB Then FRE = 0

        If ATT2 = 0 Then
            ' With ATT2 = 0 the offsets mirror Ltdef_i's PH layout: TF, PH/2, PH-TF, then either
            ' PH or TS, PH-TS, PH.
            If TS > TF / 2 Then FRE = 0
            If FRE > 0 Then
                If (PB - FRE) / 2 > TS Then
                    ReDim Dist(5)
                    Dist(3) = TS 'TAGLIO STECCA
                    Dist(4) = PH - TS 'TAGLIO STECCA
                    Dist(5) = PH
                Else
                    Dist(3) = PH
                End If
            Else
                Dist(3) = PH
            End If
            Dist(0) = TF
            Dist(1) = PH / 2
            Dist(2) = PH - TF
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            If ATT1 = 4 Or ATT1 = 7 Then
                ObjList(2).Layer = LayHidd
                ObjList(4).Layer = LayHidd
            End If
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat 'elimina staffa simmetrica
                ObjList(6).Layer = LayMat 'elimina staffa simmetrica
            End If
        Else
            ' ATT2 not 0 uses a three-value Dist, or a five-value one when (PB-FRE)/2 > TS.
            ' Example: PB=200, TS=10, FRE=30 gives [30,35,40,190,200] for ATT1 6 or 7, and
            ' [170,85,10,160,200] otherwise.
            DTOT = TS
            ReDim Dist(2)
            If FRE > 0 Then
                If (PB - FRE) / 2 > TS Then
                    DTOT = PB - FRE
                    ReDim Dist(4)
                    If ATT1 = 6 Or ATT1 = 7 Then
                        Dist(2) = FRE + TS 'TAGLIO STECCA
                        Dist(3) = PB - TS 'TAGLIO STECCA
                    Else
                        Dist(2) = TS 'TAGLIO STECCA
                        Dist(3) = PB - FRE - TS 'TAGLIO STECCA
                    End If
                    Dist(4) = PB

                Else
                    Dist(2) = PB
                End If
            Else
                Dist(2) = PB
            End If
            ' Entries 0 and 1 depend on both ATT1 and FRE. Without FRE they use PB-DTOT or DTOT
            ' with PB/2. Example: PB=200, TS=10 gives 190 or 10, with 100.
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    Dist(0) = FRE
                    Dist(1) = FRE + TS / 2
                Else
                    Dist(0) = PB - DTOT
                    Dist(1) = PB / 2
                End If

            Else
                If FRE > 0 Then
                    Dist(0) = PB - FRE
                    Dist(1) = DTOT / 2
                Else
                    Dist(0) = DTOT
                    Dist(1) = PB / 2
                End If
            End If
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
  
            ObjList(2).Layer = LayHidd
            ObjList(3).Layer = LayCent
            ' Here the optional entries are 4 and 5, one lower than in the ATT2 = 0 branch,
            ' because this Dist is one value shorter.
            If ObjList.Count > 5 Then
                ObjList(4).Layer = LayMat 'elimina staffa simmetrica
                ObjList(5).Layer = LayMat 'elimina staffa simmetrica
            End If
        End If

        Return ObjList

    End Function

    ''' <summary>
    ''' Lays out TS, PB/2, PB-TS, PB when ATT2 = 1, or TF, PH/2, PH-TF, PH otherwise. A TF of 0
    ''' falls back to TS. The two inner offsets always get LayHidd, and TY "O" chooses LayCent over
    ''' LayDots for the centre entry.
    ''' </summary>
    Private Function Ltdef_r(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset, Optional ByVal TY As String = "") As ArrayList
        Dim Dist(3) As Double
        If ATT2 = 1 Then
            Dist(0) = TS
            Dist(1) = PB / 2
            Dist(2) = PB - TS
            Dist(3) = PB
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            ObjList(2).Layer = LayHidd
            If TY = "O" Then
                ObjList(3).Layer = LayCent
            Else
                ObjList(3).Layer = LayDots
            End If
            ObjList(4).Layer = LayHidd
        Else
            If TF = 0 Then TF = TS
            Dist(0) = TF
            Dist(1) = PH / 2
            Dist(2) = PH - TF
            Dist(3) = PH
            ObjList = Pside(ObjList, Dist, PtOffset, Nothing)
            ObjList(2).Layer = LayHidd
            If TY = "O" Then
                ObjList(3).Layer = LayCent
            Else
                ObjList(3).Layer = LayDots
            End If
            ObjList(4).Layer = LayHidd
        End If

        Return ObjList

    End Function

    ''' <summary>
    ''' Maps ATT1 4↔6 and 5↔7, and swaps FLI with FRE, before delegating to Ltdef_z with all other
    ''' arguments unchanged.
    ''' </summary>
    Private Function Ltdef_zh(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim ATT1_SAVE As Integer
        Dim SAV As Double
        ATT1_SAVE = ATT1
        If ATT1_SAVE = 4 Then ATT1 = 6
        If ATT1_SAVE = 5 Then ATT1 = 7
        If ATT1_SAVE = 6 Then ATT1 = 4
        If ATT1_SAVE = 7 Then ATT1 = 5
        SAV = FLI
        FLI = FRE
        FRE = SAV

        ObjList = Ltdef_z(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList

    End Function

#End Region

End Module
