' Builds a table of values for several section shapes from the section dimensions and two attitude
' codes. It passes that table, the item list and the offset to Pside, then sets layers on items of
' the returned list by their index. ATT2 = 0 gives a table over PH built from TF, PH/2 and PH -
' TF; any other ATT2 gives a table across PB built from FLI, FRE and TS. Ltdef_hh exchanges the
' two sides and the 4/6 and 5/7 codes, then runs Ltdef_h. Ltdef_z also reads and writes the
' module-level NH1, ZO and ZHO, so its result can depend on an earlier call. AcadInit attaches the
' shared acad and AcDoc to a running ZWCAD instance.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Interop
Imports ZwSoft.ZwCAD.Interop.Common
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports TelvovanLib.DataBaseLayer
Imports TelvovanLib.Win
Imports TelvovanLib.Win.Application
Imports TelvovanLib.Zwcad
Imports TelvovanLib.Zwcad.EntityExtensions
Imports TelvovanLib.Enumerati
Imports System.Drawing 'FontStyle
Imports MOD_Profil_Uti

Partial Module TelvovanProfil

#Region "Tableau Vide"
    ''' <summary>
    ''' Fills TblV, hands it to Pside, then picks layers by fixed positions in the returned list.
    ''' Those indices require the list to reach them: at least five items in the simple branch and
    ''' four in the double branch.
    ''' </summary>
    Private Function Ltdef_z( _
                       ByVal ObjList As ArrayList, _
                       ByVal PB As Double, _
                       ByVal PH As Double, _
                       ByVal TS As Double, _
                       ByVal TF As Double, _
                       ByVal FLI As Double, _
                       ByVal FRE As Double, _
                       ByVal ATT1 As Int32, _
                       ByVal ATT2 As Int32, _
                       ByVal PtOffset As Object) As ArrayList

        Dim TblV(2) As Double
        Dim Tampon2 As Double
        Dim Tampon As Int32

        If ATT2 = 0 Then ' Attitude simple
            ' ReDim without Preserve gives a fresh zeroed array. Every slot is assigned
            ' afterwards, so nothing from the earlier size survives.
            ReDim TblV(3)
            ' When TS exceeds half of TF, the FLI and FRE values are dropped and the four-value
            ' table is used. For example, TS = 8 and TF = 12 gives 8 > 6.
            If TS > TF / 2 Then
                FLI = 0 : FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                ' The six-value form needs the width left between FLI and FRE to exceed twice TS.
                ' PB = 100, FLI = 20, FRE = 10 and TS = 8 gives 35 > 8, so TblV holds TF, PH/2, PH
                ' - TF, 8, PH - 8 and PH.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(5)
                    TblV(3) = TS
                    TblV(4) = PH - TS
                    TblV(5) = PH
                Else
                    TblV(3) = PH
                End If
            Else
                TblV(3) = PH
            End If
            TblV(0) = TF
            TblV(1) = PH / 2
            TblV(2) = PH - TF
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            If ATT1 = 4 Or ATT1 = 7 Then ObjList.Item(2).Layer = LayHidd
            ObjList.Item(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then ObjList.Item(4).Layer = LayHidd
            ' Items 5 and 6 are set only when the list has more than six items, so a shorter list
            ' leaves them untouched.
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If
        Else ' Attitude double
            ' Tampon2 is the span placed between TblV(0) and TblV(1). It is TS by default, or the
            ' whole width between FLI and FRE when that width exceeds twice TS. The simple
            ' branch's TS > TF/2 check does not apply here.
            Tampon2 = TS
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(4)
                    Tampon2 = PB - FLI - FRE
                    ' Codes 6 and 7 measure from the FRE side and the others from the FLI side.
                    ' With PB = 100, FLI = 20, FRE = 10, TS = 8 and ATT1 = 4, the table is 20, 90,
                    ' 28, 82, 100.
                    If ATT1 = 6 Or ATT1 = 7 Then
                        TblV(2) = FRE + TS
                        TblV(3) = PB - FLI - TS
                    Else
                        TblV(2) = FLI + TS
                        TblV(3) = PB - FRE - TS
                    End If
                    TblV(4) = PB
                Else
                    ' Without room for the inner values, the table keeps the three slots of its
                    ' declared size, ending at PB.
                    TblV(2) = PB
                End If
            Else
                TblV(2) = PB
            End If
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    TblV(0) = FRE
                    TblV(1) = FRE + Tampon2
                Else
                    ' With no offset on the chosen side, the span is centred. PB = 100 and TS = 8
                    ' gives 46, 54, then 100.
                    TblV(0) = (PB - Tampon2) / 2
                    TblV(1) = (PB - Tampon2) / 2 + Tampon2
                End If
            Else
                If FLI > 0 Then
                    TblV(0) = FLI
                    TblV(1) = FLI + Tampon2
                Else
                    TblV(0) = (PB - Tampon2) / 2
                    TblV(1) = (PB - Tampon2) / 2 + Tampon2
                End If
            End If
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            ' The test holds when the first "_T" in NH1 sits at its last two characters. Only then
            ' is ZHO cleared and ZO set from ATT1, and only for ATT2 = 1 with ATT1 5 or 7.
            Tampon = NH1.IndexOf("_T")
            If Tampon = NH1.Length - 2 Then
                ZHO = 0
                If ATT2 = 1 And ATT1 = 5 Then ZO = 1
                If ATT2 = 1 And ATT1 = 7 Then ZO = 2
            End If
            ' A ZO of 1 or 2 hides both items 2 and 3, whether it was set just above or arrived
            ' already set.
            If ZO = 2 Or ZO = 1 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(3).Layer = LayHidd
            End If
            If ATT1 = 4 Or ATT1 = 7 Or ZHO = 2 Then ObjList.Item(2).Layer = LayHidd
            If ATT1 = 5 Or ATT1 = 6 Or ZHO = 1 Then ObjList.Item(3).Layer = LayHidd
            ' ZO is turned into the opposite ZHO value and cleared. A later call's ZHO test above
            ' then sees 2 after a ZO of 1, and 1 after a ZO of 2.
            If ZO = 1 Then ZHO = 2
            If ZO = 2 Then ZHO = 1
            ZO = 0
            ' In this branch the material layers go to items 4 and 5, set only when the list has
            ' more than five items.
            If ObjList.Count > 5 Then
                ObjList.Item(4).Layer = LayMat
                ObjList.Item(5).Layer = LayMat
            End If
        End If
        Ltdef_z = ObjList
    End Function


    Private Function Ltdef_hh( _
                      ByVal ObjList As ArrayList, _
                      ByVal PB As Double, _
                      ByVal PH As Double, _
                      ByVal TS As Double, _
                      ByVal TF As Double, _
                      ByVal FLI As Double, _
                      ByVal FRE As Double, _
                      ByVal ATT1 As Int32, _
                      ByVal ATT2 As Int32, _
                      ByVal PtOffset As Object) As ArrayList

        Dim Tampon As Int32
        Dim Tampon2 As Double

        ' Reading the original code from Tampon keeps the four remaps from chaining. Testing ATT1
        ' itself would turn 4 into 6 and straight back into 4.
        Tampon = ATT1
        If Tampon = 4 Then ATT1 = 6
        If Tampon = 5 Then ATT1 = 7
        If Tampon = 6 Then ATT1 = 4
        If Tampon = 7 Then ATT1 = 5
        ' FLI and FRE are exchanged too, so Ltdef_h runs with both sides swapped.
        Tampon2 = FLI : FLI = FRE : FRE = Tampon2

        ObjList = Ltdef_h(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Ltdef_hh = ObjList
    End Function


    ''' <summary>
    ''' Builds the same tables as Ltdef_z. The simple branch never hides item 2, and the double
    ''' branch ignores NH1, ZO and ZHO and chooses hidden items by ATT1 alone.
    ''' </summary>
    Private Function Ltdef_h( _
                       ByVal ObjList As ArrayList, _
                       ByVal PB As Double, _
                       ByVal PH As Double, _
                       ByVal TS As Double, _
                       ByVal TF As Double, _
                       ByVal FLI As Double, _
                       ByVal FRE As Double, _
                       ByVal ATT1 As Int32, _
                       ByVal ATT2 As Int32, _
                       ByVal PtOffset As Object) As ArrayList

        ' The four declared slots are used as they are by the simple branch when no inner values
        ' fit.
        Dim TblV(3) As Double
        Dim Tampon2 As Double

        If ATT2 = 0 Then ' Attitude simple
            If TS > TF / 2 Then
                FLI = 0 : FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(5)
                    TblV(3) = TS
                    TblV(4) = PH - TS
                    TblV(5) = PH
                Else
                    TblV(3) = PH
                End If
            Else
                TblV(3) = PH
            End If
            TblV(0) = TF
            TblV(1) = PH / 2
            TblV(2) = PH - TF
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            ObjList.Item(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then ObjList.Item(4).Layer = LayHidd
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If
        Else ' Attitude double
            ' ReDim shrinks the table to three slots, the size kept when no inner values fit.
            ReDim TblV(2)
            Tampon2 = TS
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(4)
                    Tampon2 = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        TblV(2) = FRE + TS
                        TblV(3) = PB - FLI - TS
                    Else
                        TblV(2) = FLI + TS
                        TblV(3) = PB - FRE - TS
                    End If
                    TblV(4) = PB
                Else
                    TblV(2) = PB
                End If
            Else
                TblV(2) = PB
            End If
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    TblV(0) = FRE
                    TblV(1) = FRE + Tampon2
                Else
                    TblV(0) = (PB - Tampon2) / 2
                    TblV(1) = (PB - Tampon2) / 2 + Tampon2
                End If
            Else
                If FLI > 0 Then
                    TblV(0) = FLI
                    TblV(1) = FLI + Tampon2
                Else
                    TblV(0) = (PB - Tampon2) / 2
                    TblV(1) = (PB - Tampon2) / 2 + Tampon2
                End If
            End If
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            ' Code 4 hides only item 2, code 6 only item 3, and codes 5 and 7 hide both.
            If ATT1 = 4 Or ATT1 = 5 Or ATT1 = 7 Then ObjList.Item(2).Layer = LayHidd
            If ATT1 = 5 Or ATT1 = 6 Or ATT1 = 7 Then ObjList.Item(3).Layer = LayHidd
            If ObjList.Count > 5 Then
                ObjList.Item(4).Layer = LayMat
                ObjList.Item(5).Layer = LayMat
            End If
        End If

        Ltdef_h = ObjList
    End Function

    Private Function Ltdef_us( _
                         ByVal ObjList As ArrayList, _
                         ByVal PB As Double, _
                         ByVal PH As Double, _
                         ByVal TS As Double, _
                         ByVal TF As Double, _
                         ByVal FLI As Double, _
                         ByVal FRE As Double, _
                         ByVal ATT1 As Int32, _
                         ByVal ATT2 As Int32, _
                         ByVal PtOffset As Object) As ArrayList

        ' The two declared slots are used by the double branch when nothing fits between FLI and
        ' FRE.
        Dim TblV(1) As Double
        Dim Tampon2 As Double

        If ATT2 = 0 Then ' Attitude simple
            ReDim TblV(3)
            If TS > TF / 2 Then
                FLI = 0 : FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(5)
                    TblV(3) = TS
                    TblV(4) = PH - TS
                    TblV(5) = PH
                Else
                    TblV(3) = PH
                End If
            Else
                TblV(3) = PH
            End If
            TblV(0) = TF
            TblV(1) = PH / 2
            TblV(2) = PH - TF
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            ObjList.Item(3).Layer = LayCent
            ' Codes 5 and 6 hide items 2 and 4 together, while item 3 always takes the centre
            ' layer.
            If ATT1 = 5 Or ATT1 = 6 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(4).Layer = LayHidd
            End If
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If
        Else ' Attitude double
            Tampon2 = TS
            If FLI > 0 Or FRE > 0 Then
                ' This double table has a single offset. With room, Tampon2 is PB - FLI and the
                ' values are PB - Tampon2, FLI + TS, PB - TS and PB. PB = 100, FLI = 20 and TS = 8
                ' gives 20, 28, 92, 100. FRE only enters the room test.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TblV(3)
                    Tampon2 = PB - FLI
                    TblV(1) = FLI + TS
                    TblV(2) = PB - TS
                    TblV(3) = PB
                Else
                    TblV(1) = PB
                End If
            Else
                TblV(1) = PB
            End If
            ' Without room, Tampon2 stays TS, giving PB - TS and PB, for example 92 and 100.
            TblV(0) = PB - Tampon2
            ObjList = Pside(ObjList, TblV, PtOffset, Nothing)
            ' Item 2 is hidden whatever ATT1 is. The material layers go to items 3 and 4 when the
            ' list has more than four items.
            ObjList.Item(2).Layer = LayHidd
            If ObjList.Count > 4 Then
                ObjList.Item(3).Layer = LayMat
                ObjList.Item(4).Layer = LayMat
            End If
        End If
        Ltdef_us = ObjList
    End Function

    Private Function Ltdef_x( _
                      ByVal ObjList As ArrayList, _
                      ByVal PB As Double, _
                      ByVal PH As Double, _
                      ByVal TS As Double, _
                      ByVal TF As Double, _
                      ByVal FLI As Double, _
                      ByVal FRE As Double, _
                      ByVal ATT1 As Int32, _
                      ByVal ATT2 As Int32, _
                      ByVal PtOffset As Object) As ArrayList

        Dim TblV(3) As Double

        ' The list comes back exactly as it was passed in.
        Ltdef_x = ObjList
    End Function

    Friend Sub AcadInit()
        Try
            ' GetObject with no path binds to an already running instance through its ProgID and
            ' does not start one. If none is running, it throws.
            acad = GetObject(, "ZWCAD+.Application")
            AcDoc = acad.ActiveDocument
        Catch Ex As Exception
            ' The retry repeats the attach and also makes the application visible. A second
            ' failure leaves acad and AcDoc Nothing, which the callers check for.
            Try
                acad = GetObject(, "ZWCAD+.Application")
                AcDoc = acad.ActiveDocument
                acad.Visible = True
            Catch Exx As Exception
                acad = Nothing
                AcDoc = Nothing
            End Try
        End Try
    End Sub
#End Region

End Module
