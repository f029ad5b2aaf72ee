' Builds a list of drawing items for several profile shapes. Each function works out an array PtQ
' of doubles from PB, PH, TS, TF, FLI and FRE and passes it, with ObjList and PtOffset, to Pside.
' It then sets Layer on items of the returned list by index, using LayHidd, LayCent, LayMat or
' LayDots. Most functions branch on ATT2, and ATT1 values 4 to 7 pick mirrored variants. Ltdef_lx,
' Ltdef_uh and Ltdef_zh remap ATT1 and then forward to another function; the last two also swap
' FLI and FRE. Ltdef_lx passes the shared ZHO value to Ltdef_l.
Imports System.Math
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports CalneRex.Lib
Imports CalneRex.Lib.DIVERSI

Partial Module TelvovanProfil


    '*****************************************************************
    '*      Profil Euro                                             *
    '*                                                               *
    '*****************************************************************
    '                                              Verifica condizioni
    Private Function Ltdef_i(
                ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        ' ATT1 is not read here. AL starts at TS and becomes the gap between FLI and FRE only when
        ' that gap leaves more than TS on each side.
        Dim AL#, PtQ#(3)

        AL = TS
        If ATT2 = 1 Then ' PB
            If FLI > 0 Or FRE > 0 Then
                ' With PB=100, FLI=10, FRE=20 and TS=5 the test gives 35 > 5, so AL=70 and PtQ
                ' ends as 15, 50, 85, 15, 75, 100. With FLI and FRE both zero, PB=100 and TS=5 it
                ' ends as 47.5, 50, 52.5, 100.
                If (PB - FLI - FRE) / 2 > TS Then
                    ' ReDim without Preserve clears the array, which is why entries 0 to 2 are
                    ' filled only after this branch.
                    ReDim PtQ(5)
                    AL = PB - FLI - FRE
                    PtQ(3) = FLI + TS : PtQ(4) = PB - FRE - TS : PtQ(5) = PB
                Else : PtQ(3) = PB : End If
            Else : PtQ(3) = PB : End If
            PtQ(0) = (PB - AL) / 2 : PtQ(1) = PB / 2 : PtQ(2) = PtQ(0) + AL
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ' Items 2 to 4 are set without a count check, while items 5 and 6 are set only when
            ' the list has more than six entries.
            ObjList(2).Layer = LayHidd : ObjList(3).Layer = LayCent : ObjList(4).Layer = LayHidd
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat : ObjList(6).Layer = LayMat
            End If
        Else ' PH
            ' In a single-line If every statement after Then belongs to it. Both FLI and FRE are
            ' cleared only when TS exceeds half of TF, and that also rules out the six-value
            ' layout below.
            If TS > TF / 2 Then FLI = 0 : FRE = 0
            If FLI > 0 Or FRE > 0 Then
                ' The fit test uses PB even though the values come from PH. With PB=100,
                ' FLI=FRE=10, TS=3, PH=200 and TF=8 the result is 8, 100, 192, 3, 197, 200.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim PtQ(5) : PtQ(3) = TS : PtQ(4) = PH - TS : PtQ(5) = PH
                Else : PtQ(3) = PH : End If
            Else : PtQ(3) = PH : End If
            PtQ(0) = TF : PtQ(1) = PH / 2 : PtQ(2) = PH - TF
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat : ObjList(6).Layer = LayMat
            End If
        End If
        Return ObjList
    End Function

    ''' <summary>
    ''' When ATT2 is 0, an ATT1 of 4 or 6 takes the first value from TF and any other ATT1 takes it
    ''' from PH-TF. Otherwise the values run across PB, and ATT1 6 or 7 mirrors them by taking FRE
    ''' first.
    ''' </summary>
    Private Function Ltdef_t(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        Dim PtQ#(1), AL#

        If ATT2 = 0 Then
            If ATT1 = 4 Or ATT1 = 6 Then
                ' Clearing FLI and FRE here forces the two-value form, TF followed by PH.
                If TS > TF / 2 Then FLI = 0 : FRE = 0
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim PtQ(3) : PtQ(1) = TS : PtQ(2) = PH - TS : PtQ(3) = PH
                    Else : PtQ(1) = PH : End If
                Else : PtQ(1) = PH : End If
                PtQ(0) = TF
                ObjList = Pside(ObjList, PtQ, PtOffset)
                If ObjList.Count > 4 Then
                    ObjList(3).Layer = LayMat : ObjList(4).Layer = LayMat
                End If
            Else
                If TS > TF / 2 Then FLI = 0 : FRE = 0
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        ReDim PtQ(3) : PtQ(1) = TS : PtQ(2) = PH - TS : PtQ(3) = PH
                    Else : PtQ(1) = PH : End If
                Else : PtQ(1) = PH : End If
                PtQ(0) = PH - TF
                ObjList = Pside(ObjList, PtQ, PtOffset)
                If ObjList.Count > 4 Then
                    ObjList(3).Layer = LayMat : ObjList(4).Layer = LayMat
                End If
            End If
        Else
            ' PtQ starts with four entries. It grows to six only when FLI and FRE leave more than
            ' TS on each side.
            AL = TS : ReDim PtQ(3)
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim PtQ(5) : AL = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        ' In the mirrored case, PB=100, FLI=10, FRE=20, TS=5 and ATT1=6 give AL=70
                        ' and PtQ 20, 50, 90, 25, 85, 100.
                        PtQ(3) = FRE + TS : PtQ(4) = PB - FLI - TS
                    Else
                        PtQ(3) = FLI + TS : PtQ(4) = PB - FRE - TS
                    End If
                    PtQ(5) = PB
                Else : PtQ(3) = PB : End If
                ' PtQ(0) takes FRE or FLI whenever either is positive, including when the fit test
                ' failed and AL stayed TS.
                If ATT1 = 6 Or ATT1 = 7 Then PtQ(0) = FRE Else PtQ(0) = FLI
            Else : PtQ(3) = PB : PtQ(0) = (PB - TS) / 2 : End If
            PtQ(1) = PB / 2 : PtQ(2) = PtQ(0) + AL
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ' For ATT1 7 or 5, items 2 and 4 go to LayHidd. Item 3 goes to LayCent in every case
            ' of this branch.
            If ATT1 = 7 Or ATT1 = 5 Then
                ObjList(2).Layer = LayHidd : ObjList(4).Layer = LayHidd
            End If
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat : ObjList(6).Layer = LayMat
            End If
        End If
        Return ObjList
    End Function

    ''' <summary>
    ''' Builds two values, half and full of PB when ATT2 is 1 and of PH otherwise. When the chosen
    ''' dimension is zero, the other one stands in. Item 2 goes to LayCent when TY is "RND" and to
    ''' LayDots otherwise.
    ''' </summary>
    Private Function Ltdef_f(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object,
                    Optional ByVal TY As String = "") As ArrayList

        Dim PtQ#(1)

        If ATT2 = 1 Then
            ' For example, PB=0 and PH=40 give PtQ 20, 40.
            If PB = 0 Then PB = PH
            PtQ(0) = PB / 2 : PtQ(1) = PB
            ObjList = Pside(ObjList, PtQ, PtOffset)
            If TY = "RND" Then ObjList(2).Layer = LayCent Else ObjList(2).Layer = LayDots
        Else
            If PH = 0 Then PH = PB
            PtQ(0) = PH / 2 : PtQ(1) = PH
            ObjList = Pside(ObjList, PtQ, PtOffset)
            If TY = "RND" Then ObjList(2).Layer = LayCent Else ObjList(2).Layer = LayDots
        End If
        Return ObjList
    End Function
    '
    Private Function Ltdef_6k(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        Dim PtQ#(1), TmpR#
        If ATT2 = 1 Then    '  PB
            ' The ATT2 = 1 path replaces PtQ with a three-entry array. Neither branch of this
            ' function changes any layer.
            PtQ = New Double(2) {}
            If PB = 0 Then PB = PH
            ' All three values are multiples of PH/3.464. PH=34.64 gives TmpR=10 and PtQ 10, 30,
            ' 40.
            TmpR = PH / 3.464 : PtQ(0) = TmpR : PtQ(1) = TmpR * 3 : PtQ(2) = TmpR * 4
            ObjList = Pside(ObjList, PtQ, PtOffset)
        Else ' PH
            If PH = 0 Then PH = PB
            ' PB stands in for a zero PH, and the values are then half and full of PH.
            PtQ(0) = PH / 2 : PtQ(1) = PH
            ObjList = Pside(ObjList, PtQ, PtOffset)
        End If
        Return ObjList
    End Function

    Private Function Ltdef_lx(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        ' TmpI keeps the incoming ATT1 so that each test reads the original value. Testing ATT1
        ' itself would turn 4 into 7 and then back into 4 on the last line.
        Dim TmpI As Integer = ATT1
        ' ZHO is shared with Ltdef_l, which reads it in its ATT2-nonzero branch. It is cleared
        ' first so that an earlier call's value does not carry over.
        ZHO = 0
        If TmpI = 4 Then ATT1 = 7
        If TmpI = 5 Then ATT1 = 6
        If TmpI = 6 Then ATT1 = 5
        If TmpI = 7 Then ATT1 = 4
        ' ZHO becomes 2 for an original ATT1 of 5 and 1 for an original 6, but only when ATT2 is
        ' 1. Ltdef_l treats both values alike and hides item 2.
        If ATT2 = 1 And TmpI = 5 Then
            ZHO = 2
        ElseIf ATT2 = 1 And TmpI = 6 Then
            ZHO = 1
        End If
        ObjList = Ltdef_l(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList
    End Function
    Private Function Ltdef_l(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        ' When ATT2 is 0, an ATT1 of 4 or 6 measures from TF and any other ATT1 from PH-TF.
        ' Otherwise the values run across PB, and an ATT1 other than 4 or 5 mirrors them.
        Dim ID As Integer = 0, PtQ#(1), AL#

        If ATT2 = 0 Then
            ' The clearing comes before both ATT1 paths, so a TS larger than half of TF always
            ' gives the two-value form.
            If TS > TF / 2 Then FLI = 0 : FRE = 0
            If ATT1 = 4 Or ATT1 = 6 Then
                If FRE > 0 Then
                    ' Only FRE enters the fit test in this branch.
                    If (PB - FRE) / 2 > TS Then
                        ReDim PtQ(3) : PtQ(1) = TS : PtQ(2) = PH - TS : PtQ(3) = PH
                    Else : PtQ(1) = PH : End If
                Else : PtQ(1) = PH : End If
                PtQ(0) = TF : ObjList = Pside(ObjList, PtQ, PtOffset)
            Else
                If FRE > 0 Then
                    If (PB - FRE) / 2 > TS Then
                        ReDim PtQ(3) : PtQ(1) = TS : PtQ(2) = PH - TS : PtQ(3) = PH
                    Else : PtQ(1) = PH : End If
                Else : PtQ(1) = PH : End If
                PtQ(0) = PH - TF : ObjList = Pside(ObjList, PtQ, PtOffset)
            End If
            If ObjList.Count > 4 Then
                ObjList(3).Layer = LayMat : ObjList(4).Layer = LayMat
            End If
            If ATT1 = 4 Or ATT1 = 5 Then
                ObjList(2).Layer = LayHidd
            End If
        Else
            AL = TS
            ' The fit test subtracts both FLI and FRE, but AL becomes PB-FRE. With ATT1=4, PB=100,
            ' FLI=0, FRE=20 and TS=5 the test gives 40 > 5, AL=80 and PtQ 80, 5, 75, 0, 100.
            If ATT1 = 4 Or ATT1 = 5 Then
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        AL = PB - FRE : ReDim PtQ(4)
                        PtQ(1) = TS : PtQ(2) = PB - FRE - TS : PtQ(3) = 0 : PtQ(4) = PB
                    Else : PtQ(1) = PB : End If
                Else : PtQ(1) = PB : End If
                PtQ(0) = AL : ObjList = Pside(ObjList, PtQ, PtOffset)
            Else
                If FLI > 0 Or FRE > 0 Then
                    If (PB - FLI - FRE) / 2 > TS Then
                        AL = PB - FRE : ReDim PtQ(4)
                        ' For the other ATT1 values the same numbers give PtQ(0)=PB-AL=20 and PtQ
                        ' 20, 25, 95, 0, 100.
                        PtQ(1) = FRE + TS : PtQ(2) = PB - TS : PtQ(3) = 0 : PtQ(4) = PB
                    Else : PtQ(1) = PB : End If
                Else : PtQ(1) = PB : End If
                PtQ(0) = PB - AL : ObjList = Pside(ObjList, PtQ, PtOffset)
            End If
            ' Ltdef_l never resets ZHO, so it holds whatever value was last stored in it.
            If ZHO = 1 Or ZHO = 2 Then
                ObjList(2).Layer = LayHidd
            End If
            If ObjList.Count > 4 Then
                ObjList(3).Layer = LayMat : ObjList(4).Layer = LayMat
                ObjList(5).Layer = LayHidd
            End If
            ' For ATT1 5 or 7, item 2 is hidden whatever ZHO holds.
            If ATT1 = 5 Or ATT1 = 7 Then
                ObjList(2).Layer = LayHidd
            End If
        End If
        Return ObjList
    End Function
    '
    Private Function Ltdef_uh(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        ' Remaps ATT1 as 4↔6 and 5↔7 through TmpI, then swaps FLI and FRE before delegating.
        ' Ltdef_u reads only FRE, so the incoming FLI is the value that drives the result.
        Dim TmpI As Integer = ATT1, TmpR As Double
        If TmpI = 4 Then ATT1 = 6
        If TmpI = 5 Then ATT1 = 7
        If TmpI = 6 Then ATT1 = 4
        If TmpI = 7 Then ATT1 = 5

        TmpR = FLI : FLI = FRE : FRE = TmpR

        ObjList = Ltdef_u(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList
    End Function

    Private Function Ltdef_u(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        Dim PtQ#(3), AL#

        ' A FRE larger than PB is treated as zero, which gives the layout without it.
        If FRE > PB Then FRE = 0
        If ATT2 = 0 Then
            If TS > TF / 2 Then FRE = 0
            If FRE > 0 Then
                ' With PB=100, FRE=20, TS=3, PH=200 and TF=8 the result is 8, 100, 192, 3, 197,
                ' 200.
                If (PB - FRE) / 2 > TS Then
                    ReDim PtQ(5) : PtQ(3) = TS : PtQ(4) = PH - TS : PtQ(5) = PH
                Else : PtQ(3) = PH : End If
            Else : PtQ(3) = PH : End If
            PtQ(0) = TF : PtQ(1) = PH / 2 : PtQ(2) = PH - TF
            ObjList = Pside(ObjList, PtQ, PtOffset)
            If ATT1 = 4 Or ATT1 = 7 Then
                ObjList(2).Layer = LayHidd : ObjList(4).Layer = LayHidd
            End If
            ObjList(3).Layer = LayCent
            If ObjList.Count > 6 Then
                ObjList(5).Layer = LayMat : ObjList(6).Layer = LayMat
            End If
        Else
            ' In this branch PtQ starts with three entries and grows to five only when FRE leaves
            ' more than TS on each side.
            AL = TS : ReDim PtQ(2)
            If FRE > 0 Then
                If (PB - FRE) / 2 > TS Then
                    AL = PB - FRE : ReDim PtQ(4)
                    If ATT1 = 6 Or ATT1 = 7 Then
                        PtQ(2) = FRE + TS : PtQ(3) = PB - TS
                    Else
                        PtQ(2) = TS : PtQ(3) = PB - FRE - TS
                    End If
                    PtQ(4) = PB
                Else : PtQ(2) = PB : End If
            Else : PtQ(2) = PB : End If
            ' With PB=100, FRE=20 and TS=5, AL is 80. PtQ becomes 80, 40, 5, 75, 100 for ATT1 4
            ' and 20, 60, 25, 95, 100 for ATT1 6.
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    PtQ(0) = FRE : PtQ(1) = PB - AL / 2
                Else : PtQ(0) = PB - AL : PtQ(1) = PB / 2 : End If
            Else
                If FRE > 0 Then
                    PtQ(0) = PB - FRE : PtQ(1) = AL / 2
                Else : PtQ(0) = AL : PtQ(1) = PB / 2 : End If
            End If
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ' Items 2 and 3 are set unconditionally, and items 4 and 5 only when the list has more
            ' than five entries.
            ObjList(2).Layer = LayHidd
            ObjList(3).Layer = LayCent
            If ObjList.Count > 5 Then
                ObjList(4).Layer = LayMat : ObjList(5).Layer = LayMat
            End If
        End If
        Return ObjList
    End Function
    '
    Private Function Ltdef_r(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object,
                    Optional ByVal TY As String = "") As ArrayList

        ' Builds four symmetric values inset by TS across PB when ATT2 is 1, otherwise inset by TF
        ' across PH. Items 2 and 4 go to LayHidd, and item 3 goes to LayCent when TY is "O" and to
        ' LayDots otherwise.
        Dim PtQ#(3)

        If ATT2 = 1 Then
            PtQ(0) = TS : PtQ(1) = PB / 2 : PtQ(2) = PB - TS : PtQ(3) = PB
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ObjList(2).Layer = LayHidd
            If TY = "O" Then ObjList(3).Layer = LayCent Else ObjList(3).Layer = LayDots
            ObjList(4).Layer = LayHidd
        Else
            ' A zero TF falls back to TS. PH=60, TF=0 and TS=4 give 4, 30, 56, 60.
            If TF = 0 Then TF = TS
            PtQ(0) = TF : PtQ(1) = PH / 2 : PtQ(2) = PH - TF : PtQ(3) = PH
            ObjList = Pside(ObjList, PtQ, PtOffset)
            ObjList(2).Layer = LayHidd
            If TY = "O" Then ObjList(3).Layer = LayCent Else ObjList(3).Layer = LayDots
            ObjList(4).Layer = LayHidd
        End If
        Return ObjList
    End Function

    Private Function Ltdef_zh(
                    ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double,
                    ByVal TS As Double, ByVal TF As Double, ByVal FLI As Double, ByVal FRE As Double,
                    ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset As Object) As ArrayList

        ' Applies the same ATT1 remap and FLI/FRE swap as Ltdef_uh, then returns the list from
        ' Ltdef_z unchanged.
        Dim TmpI As Integer = ATT1, TmpR As Double
        If TmpI = 4 Then ATT1 = 6
        If TmpI = 5 Then ATT1 = 7
        If TmpI = 6 Then ATT1 = 4
        If TmpI = 7 Then ATT1 = 5
        TmpR = FLI : FLI = FRE : FRE = TmpR

        ObjList = Ltdef_z(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList
    End Function

End Module
