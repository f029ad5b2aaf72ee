''' <summary>
''' Builds segment positions for one profile cross-section, passes them with the object list and a
''' point offset to Pside, and then puts entries of the returned list on layers chosen by their
''' index. Every Ltdef_ function takes the same parameters: ATT2 = 0 gives positions measured along
''' PH, any other value gives positions measured across PB, and ATT1 picks which entries go on the
''' hidden layer. Ltdef_hh mirrors its input and hands it to Ltdef_h. Ltdef_z alone reads NH1 and
''' keeps ZHO between calls, so its layers can depend on the call before. AcadInit attaches to a
''' running GCAD application and its active document.
''' </summary>
Module TelvovanProfil
    '?? mit veränderter Bedeutung
    Dim ATT1 As Integer '?? 1-10
    Dim ATT2 As Integer '?? 0-1
    ''' <summary>
    ''' ZHO carries over between Ltdef_z calls: a call that sets ZO passes it on as ZHO, which in
    ''' the next segment-branch call hides entry 2 (ZHO = 2) or entry 3 (ZHO = 1), unless that
    ''' call's NH1 ends in _T and clears it first.
    ''' </summary>
    Dim ZHO As Integer  '?? Top Struktur Zusätzlich
    ''' <summary>
    ''' ZO is set and used within one segment-branch call of Ltdef_z and is back to 0 when that
    ''' branch ends.
    ''' </summary>
    Dim ZO As Integer   '?? T1_T Hidden Struktur
    ''' <summary>
    ''' Only Ltdef_z reads NH1, to test how the name ends.
    ''' </summary>
    Dim NH1 As String
    ''' <summary>
    ''' The layer names are only read here, when entries are put on layers after Pside.
    ''' </summary>
    Dim LayHidd As String
    Dim LayMat As String
    Dim LayCent As String
    ''' <summary>
    ''' When ATT2 is not 0, entry 2 or 3 may be hidden because of ZHO left by the previous call, so
    ''' Ltdef_z calls must run in drawing order.
    ''' </summary>
    Private Function Ltdef_z(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double,
  ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim SegArr(2) As Double
        Dim SagS As Double
        If ATT2 = 0 Then

            ReDim SegArr(3)

            ' When TS is more than half of TF the flange widths are dropped, which forces the
            ' layout ending in PH.
            If TS > TF / 2 Then
                FLI = 0
                FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                ' A middle width per side above TS adds the TS and PH - TS marks; PB = 100, FLI =
                ' 10, FRE = 20, TS = 5 gives 35 > 5 and SegArr = {TF, PH/2, PH - TF, 5, PH - 5,
                ' PH}.
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ReDim SegArr(5)
                    SegArr(3) = TS
                    SegArr(4) = PH - TS
                    SegArr(5) = PH
                Else
                    SegArr(3) = PH
                End If
            Else
                SegArr(3) = PH
            End If

            SegArr(0) = TF

            SegArr(1) = PH / 2
            SegArr(2) = PH - TF

            ' The layer assignments below index into the list Pside returns, so they rely on the
            ' entry order it produces.
            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)

            If ATT1 = 4 Or ATT1 = 7 Then
                ObjList.Item(2).Layer = LayHidd
            End If


            ObjList.Item(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then
                ObjList.Item(4).Layer = LayHidd
            End If

            ' The guard limits the material layer to lists with at least seven entries, so indices
            ' 5 and 6 exist.
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If


        Else
            ' Segmente
            SagS = TS
            ' SagS is the middle width: TS by default, or the span between the flanges when there
            ' is room for them.
            If FLI > 0 Or FRE > 0 Then
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ' With PB = 100, FLI = 10, FRE = 20, TS = 5 and ATT1 not 6 or 7: SagS = 70 and
                    ' SegArr = {10, 80, 15, 75, 100}.
                    ReDim SegArr(4)
                    SagS = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        SegArr(2) = FRE + TS
                        SegArr(3) = PB - FLI - TS
                    Else
                        SegArr(2) = FLI + TS
                        SegArr(3) = PB - FRE - TS
                    End If
                    SegArr(4) = PB
                Else
                    SegArr(2) = PB
                End If
            Else
                SegArr(2) = PB
            End If
            ' ATT1 = 6 or 7 measures from FRE instead of FLI; the same numbers then give SegArr(0)
            ' = 20 and SegArr(1) = 90.
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    SegArr(0) = FRE
                    SegArr(1) = FRE + SagS
                Else
                    ' Without a flange on that side the middle part is centred; PB = 100, TS = 10
                    ' gives 45 and 55.
                    SegArr(0) = (PB - SagS) / 2
                    SegArr(1) = (PB - SagS) / 2 + SagS
                End If
            Else
                If FLI > 0 Then
                    SegArr(0) = FLI
                    SegArr(1) = FLI + SagS
                Else
                    SegArr(0) = (PB - SagS) / 2
                    SegArr(1) = (PB - SagS) / 2 + SagS
                End If
            End If

            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)

            Dim IndexT As Integer
            ' IndexOf finds the first "_T", so the test passes only when that first occurrence is
            ' the last two characters.
            IndexT = NH1.IndexOf("_T")                   ' T prüfen
            If IndexT = NH1.Length - 2 Then ' ist Tp oder Tk
                ZHO = 0
                If ATT2 = 1 And ATT1 = 5 Then ZO = 1
                If ATT2 = 1 And ATT1 = 7 Then ZO = 2
            End If

            ' ZO is set only when the name test passed and ATT2 = 1 with ATT1 = 5 or 7.
            If ZO = 2 Or ZO = 1 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(3).Layer = LayHidd
            End If
            If ATT1 = 4 Or ATT1 = 7 Or ZHO = 2 Then
                ObjList.Item(2).Layer = LayHidd
            End If
            If ATT1 = 5 Or ATT1 = 6 Or ZHO = 1 Then
                ObjList.Item(3).Layer = LayHidd
            End If
            ' The entries hidden because of ZO now are handed to the next call through ZHO, with 1
            ' and 2 swapped.
            If ZO = 1 Then ZHO = 2
            If ZO = 2 Then ZHO = 1
            ZO = 0                            '??

            If ObjList.Count > 5 Then
                ObjList.Item(4).Layer = LayMat
                ObjList.Item(5).Layer = LayMat
            End If


        End If
        Return ObjList

    End Function

    ''' <summary>
    ''' Mirrors the profile before calling Ltdef_h: ATT1 swaps 4 with 6 and 5 with 7, other values
    ''' pass unchanged, and FLI and FRE trade places.
    ''' </summary>
    Private Function Ltdef_hh(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double,
  ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        Dim ATT1Sagh As Integer
        Dim FLISagh As Double
        ATT1Sagh = ATT1
        If ATT1Sagh = 4 Then ATT1 = 6
        If ATT1Sagh = 5 Then ATT1 = 7
        If ATT1Sagh = 6 Then ATT1 = 4
        If ATT1Sagh = 7 Then ATT1 = 5
        FLISagh = FLI
        FLI = FRE
        FRE = FLISagh
        ObjList = Ltdef_h(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList

    End Function
    ''' <summary>
    ''' Lays out segments as Ltdef_z does, but never reads NH1, ZO or ZHO, and in the PH branch
    ''' never puts entry 2 on the hidden layer.
    ''' </summary>
    Private Function Ltdef_h(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double,
  ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim SegArr(3) As Double
        Dim SagS As Double
        If ATT2 = 0 Then

            If TS > TF / 2 Then
                FLI = 0
                FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ReDim SegArr(5)
                    SegArr(3) = TS
                    SegArr(4) = PH - TS
                    SegArr(5) = PH
                Else
                    SegArr(3) = PH
                End If
            Else
                SegArr(3) = PH
            End If

            SegArr(0) = TF

            SegArr(1) = PH / 2
            SegArr(2) = PH - TF

            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)


            ObjList.Item(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then
                ObjList.Item(4).Layer = LayHidd
            End If

            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If


        Else
            'Oberer Text dreht die Seiten um
            ' Segmente
            SagS = TS
            ReDim SegArr(2)
            If FLI > 0 Or FRE > 0 Then
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ReDim SegArr(4)
                    SagS = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        SegArr(2) = FRE + TS
                        SegArr(3) = PB - FLI - TS
                    Else
                        SegArr(2) = FLI + TS
                        SegArr(3) = PB - FRE - TS
                    End If
                    SegArr(4) = PB
                Else
                    SegArr(2) = PB
                End If
            Else
                SegArr(2) = PB
            End If
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0 Then
                    SegArr(0) = FRE
                    SegArr(1) = FRE + SagS
                Else
                    SegArr(0) = (PB - SagS) / 2
                    SegArr(1) = (PB - SagS) / 2 + SagS
                End If
            Else
                If FLI > 0 Then
                    SegArr(0) = FLI
                    SegArr(1) = FLI + SagS
                Else
                    SegArr(0) = (PB - SagS) / 2
                    SegArr(1) = (PB - SagS) / 2 + SagS
                End If
            End If
            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)

            ' ATT1 = 5 or 7 hides entry 2 and ATT1 = 5, 6 or 7 hides entry 3, so ATT1 = 5 and 7
            ' hide both.
            If ATT1 = 4 Or ATT1 = 5 Or ATT1 = 7 Then
                ObjList.Item(2).Layer = LayHidd
            End If
            If ATT1 = 5 Or ATT1 = 6 Or ATT1 = 7 Then
                ObjList.Item(3).Layer = LayHidd
            End If
            If ObjList.Count > 5 Then
                ObjList.Item(4).Layer = LayMat
                ObjList.Item(5).Layer = LayMat
            End If


        End If
        Return ObjList

    End Function
    ''' <summary>
    ''' The PH branch matches Ltdef_h except that ATT1 = 5 or 6 also hides entry 2; the PB branch
    ''' builds a layout open on one side.
    ''' </summary>
    Private Function Ltdef_us(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double,
                          ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim SegArr(1) As Double
        Dim SagS As Double
        If ATT2 = 0 Then

            ReDim SegArr(3)

            If TS > TF / 2 Then
                FLI = 0
                FRE = 0
            End If
            If FLI > 0 Or FRE > 0 Then
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ReDim SegArr(5)
                    SegArr(3) = TS
                    SegArr(4) = PH - TS
                    SegArr(5) = PH
                Else
                    SegArr(3) = PH
                End If
            Else
                SegArr(3) = PH
            End If

            SegArr(0) = TF

            SegArr(1) = PH / 2
            SegArr(2) = PH - TF

            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)

            ObjList.Item(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then
                ObjList.Item(2).Layer = LayHidd
                ObjList.Item(4).Layer = LayHidd
            End If
            If ObjList.Count > 6 Then
                ObjList.Item(5).Layer = LayMat
                ObjList.Item(6).Layer = LayMat
            End If


        Else
            'Oberer Text dreht die Seiten um
            ' Segmente

            SagS = TS
            ' FRE only takes part in the room test here; positions are measured from FLI alone.
            If FLI > 0 Or FRE > 0 Then
                ' PB = 100, FLI = 10, FRE = 20, TS = 5 gives SagS = 90 and SegArr = {10, 15, 95,
                ' 100}.
                If ((PB - FLI - FRE) / 2 > TS) Then
                    ReDim SegArr(3)
                    SagS = PB - FLI
                    SegArr(1) = FLI + TS
                    SegArr(2) = PB - TS
                    SegArr(3) = PB
                Else
                    SegArr(1) = PB
                End If
            Else
                SegArr(1) = PB
            End If

            ' Without room SegArr keeps two values; PB = 100, TS = 5 gives {95, 100}.
            SegArr(0) = PB - SagS

            ObjList = Pside(ObjList, SegArr, PtOffset, Nothing)
            ' In this branch entry 2 goes on the hidden layer whatever ATT1 is.
            ObjList.Item(2).Layer = LayHidd
            If ObjList.Count > 4 Then
                ObjList.Item(3).Layer = LayMat
                ObjList.Item(4).Layer = LayMat
            End If

        End If
        Return ObjList

    End Function

    ''' <summary>
    ''' Returns ObjList as passed, without calling Pside or changing any layer.
    ''' </summary>
    Private Function Ltdef_x(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double,
                          ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim SegArr(3) As Double
        Return ObjList

    End Function
    ''' <summary>
    ''' Fills the shared Acad and AcDoc; the first attach that succeeds leaves Acad.Visible
    ''' unchanged.
    ''' </summary>
    Private Sub AcadInit()
        Try 'Anfang Versuchsblock
            'Mit bereits laufender CAD-Anwendung verbinden
            Acad = CType(GetObject(, "GCAD.Application"), GcadVbaLib.GcadApplication)
            'prüft ob ein Dokument vorhanden ist
            AcDoc = Acad.ActiveDocument

        Catch ex As System.Exception 'Anfang Ausnahmebehandlung
            'Wenn beim Versuch eine Verbindung mit einer nicht vorhandenen CAD-Anwendung
            'herzustellen,einen Fehler verursacht
            'kann es leicht passieren, dass bei der anfänglichen Ausführung nur eine Exceptionsmeldung angezeigt wird
            'um diesen Fehler zu vermeiden, wird hier ein zweites Verbindugsversuch unternommen
            Try ' zweites Versuchsblock
                ' This second attempt repeats the attach. If it fails too, no application and no
                ' document are left, which the callers check for.
                Acad = CType(GetObject(, "GCAD.Application"), GcadVbaLib.GcadApplication)
                AcDoc = Acad.ActiveDocument
                'Macht GRX sichtbar
                Acad.Visible = True
            Catch ex2 As System.Exception
                ' Both are cleared together, so the caller never sees an application without a
                ' document from this path.
                Acad = Nothing
                AcDoc = Nothing
            End Try ' zweites Versuchsblock
        End Try 'Ende Versuchsblock
    End Sub


End Module
