' These routines build one profile view of a section. Each fills a table of offsets from the
' section dimensions and passes it to Pside, which returns the entity list, and then moves chosen
' list entries onto the LayHidd, LayCent or LayMat layers according to the ATT1 code. When ATT2 is
' 0 the offsets run along the height PH. Any other ATT2 value makes them run across the width PB.
' Ltdef_z also reads NH1 and carries ZO and ZHO between calls, so the order of its calls changes
' which entries become hidden. AcadInit attaches to BricsCAD, or starts it, and sets Acad and
' AcDoc.
Imports System
Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
Imports BricscadApp
Imports TELVOVAN_Lib
Imports TELVOVAN_Lib.AdditionalEx
Imports TELVOVAN_Lib.Bricscad


Partial Module TelvovanProfil



    ''' <summary>
    ''' Fills TabY, lets Pside build ObjList from it, and then changes layers by fixed list
    ''' position. The list must therefore have at least five entries after Pside.
    ''' </summary>
    Private Function Ltdef_z(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, _
   ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        ' TabY is resized with ReDim in each branch, which discards earlier values, so every entry
        ' that Pside reads is assigned after the last ReDim.
        Dim TabY(2) As Double
        Dim ipt1 As Integer
        Dim ipt2 As Double
        If ATT2 = 0 Then
            ReDim TabY(3)
            ' When the web is thicker than half the flange, FLI and FRE are treated as zero, which
            ' drops the extra TS and PH-TS offsets.
            If TS > TF / 2 Then
                FLI = 0.0#
                FRE = 0.0#
            End If
            If FLI > 0.0# Or FRE > 0.0# Then
                ' The extra offsets are added only when each side strip is wider than TS. For
                ' example, PB=200, FLI=20, FRE=30, TS=10 gives (200-50)/2=75 > 10, so TabY becomes
                ' TF, PH/2, PH-TF, TS, PH-TS, PH.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(5)
                    TabY(3) = TS
                    TabY(4) = PH - TS
                    TabY(5) = PH
                Else
                    TabY(3) = PH
                End If
            Else
                TabY(3) = PH
            End If
            ' The first three offsets are always the two flange faces and mid-height, and index 3
            ' or 5 ends the table at PH.
            TabY(0) = TF
            TabY(1) = PH / 2
            TabY(2) = PH - TF
            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)
            ' Doppio Ala in senso Z Eventuali Elementi Tratteggiati
            If ATT1 = 4 Or ATT1 = 7 Then
                ' Ala in banda a contatto flangia Inferiore
                ObjList(2).Layer = LayHidd
            End If
            ' Elementi Baricentrici
            ObjList(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then
                ' Ala in banda a contatto flangia Superiore
                ObjList(4).Layer = LayHidd
            End If
            ' More than seven entries only occur when the six-offset table was used, so entries 5
            ' and 6 exist here.
            If ObjList.Count > 6 Then
                ' Elementi in CLS
                ObjList(5).Layer = LayMat
                ObjList(6).Layer = LayMat
            End If
        Else
            ' Without FLI or FRE the band is TS wide and is centred. For PB=200 and TS=10 the
            ' table is 95, 105, 200.
            ipt2 = TS
            If FLI > 0.0# Or FRE > 0.0# Then
                ' In the wide case the band spans the clear width between FLI and FRE. With
                ' PB=200, FLI=20, FRE=30, TS=10 and ATT1=4, ipt2 is 150 and TabY is 20, 170, 30,
                ' 160, 200.
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(4)
                    ipt2 = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        TabY(2) = FRE + TS
                        TabY(3) = PB - FLI - TS
                    Else
                        TabY(2) = FLI + TS
                        TabY(3) = PB - FRE - TS
                    End If
                    TabY(4) = PB
                Else
                    TabY(2) = PB
                End If
            Else
                TabY(2) = PB
            End If

            ' ATT1 6 or 7 measures the band from the FRE side; every other code measures from FLI.
            ' If that side is zero, the band is centred in PB.
            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0.0# Then
                    TabY(0) = FRE
                    TabY(1) = FRE + ipt2
                Else
                    TabY(0) = (PB - ipt2) / 2
                    TabY(1) = (PB - ipt2) / 2 + ipt2
                End If
            Else
                If FLI > 0.0# Then
                    TabY(0) = FLI
                    TabY(1) = FLI + ipt2
                Else
                    TabY(0) = (PB - ipt2) / 2
                    TabY(1) = (PB - ipt2) / 2 + ipt2
                End If
            End If

            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)

            ' The test holds when the first "_T" in NH1 sits in its last two characters. It then
            ' clears ZHO, and it sets ZO only for ATT2=1 with ATT1 5 or 7.
            ipt1 = NH1.IndexOf("_T")
            If ipt1 = NH1.Length - 2 Then
                ZHO = 0
                If ATT2 = 1 And ATT1 = 5 Then ZO = 1
                If ATT2 = 1 And ATT1 = 7 Then ZO = 2
            End If



            ' A ZO of 1 or 2 hides both entries 2 and 3 in this call.
            If ZO = 2 Or ZO = 1 Then
                ' Doppio Ala in senso Z Eventuali Elementi Tratteggiati
                ' Ala in banda a contatto flangia Inferiore
                ObjList(2).Layer = LayHidd
                ObjList(3).Layer = LayHidd
            End If

            ' ZHO left at 2 by an earlier call also hides entry 2 here, unless the suffix test
            ' above cleared it.
            If ATT1 = 4 Or ATT1 = 7 Or ZHO = 2 Then
                ' Ala in banda a contatto flangia Inferiore
                ObjList(2).Layer = LayHidd
            End If

            If ATT1 = 5 Or ATT1 = 6 Or ZHO = 1 Then
                ' Ala in banda a contatto flangia superiore
                ObjList(3).Layer = LayHidd
            End If
            ' ZO is handed on as the opposite ZHO value and then cleared. For example, ZO=1 hides
            ' entries 2 and 3 now and leaves ZHO=2, which hides entry 2 on the next call.
            If ZO = 1 Then ZHO = 2
            If ZO = 2 Then ZHO = 1
            ZO = 0

            ' Five offsets make more than six entries, so entries 4 and 5 exist here.
            If ObjList.Count > 5 Then
                ObjList(4).Layer = LayMat
                ObjList(5).Layer = LayMat
            End If

        End If

        Return ObjList
    End Function

    ''' <summary>
    ''' Mirrors the section and then draws it through Ltdef_h.
    ''' </summary>
    Private Function Ltdef_hh(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, _
ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList
        ' The original code is kept in iAtt so each If tests the incoming value. Testing ATT1
        ' directly would turn 4 into 6 and then back into 4.
        Dim iAtt As Integer = ATT1
        Dim ipot As Double

        If iAtt = 4 Then ATT1 = 6
        If iAtt = 5 Then ATT1 = 7
        If iAtt = 6 Then ATT1 = 4
        If iAtt = 7 Then ATT1 = 5

        ' FLI and FRE are swapped so that the side offsets follow the mirrored ATT1 codes.
        ipot = FLI : FLI = FRE : FRE = ipot

        ObjList = Ltdef_h(ObjList, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, PtOffset)
        Return ObjList
    End Function

    ''' <summary>
    ''' Builds the same tables as Ltdef_z, but it has no ZO or ZHO state. It also hides a different
    ''' set of entries.
    ''' </summary>
    Private Function Ltdef_h(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, _
     ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim TabY(3) As Double
        Dim ipt1 As Double
        If ATT2 = 0 Then
            If TS > TF / 2 Then
                FLI = 0.0#
                FRE = 0.0#
            End If
            If FLI > 0.0# Or FRE > 0.0# Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(5)
                    TabY(3) = TS
                    TabY(4) = PH - TS
                    TabY(5) = PH
                Else
                    TabY(3) = PH
                End If
            Else
                TabY(3) = PH
            End If
            TabY(0) = TF
            TabY(1) = PH / 2
            TabY(2) = PH - TF
            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)

            ' In this branch only codes 5 and 6 hide an entry, and that entry is 4.
            ObjList(3).Layer = LayCent
            If ATT1 = 5 Or ATT1 = 6 Then
                ' Ala in banda a contatto flangia superiore
                ObjList(4).Layer = LayHidd
            End If

            If ObjList.Count > 6 Then
                ' Elementi in CLS
                ObjList(5).Layer = LayMat
                ObjList(6).Layer = LayMat
            End If
        Else
            ipt1 = TS
            If FLI > 0.0# Or FRE > 0.0# Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(4)
                    ipt1 = PB - FLI - FRE
                    If ATT1 = 6 Or ATT1 = 7 Then
                        TabY(2) = FRE + TS
                        TabY(3) = PB - FLI - TS
                    Else
                        TabY(2) = FLI + TS
                        TabY(3) = PB - FRE - TS
                    End If
                    TabY(4) = PB
                Else
                    TabY(2) = PB
                End If
            Else
                TabY(2) = PB
            End If

            If ATT1 = 6 Or ATT1 = 7 Then
                If FRE > 0.0# Then
                    TabY(0) = FRE
                    TabY(1) = FRE + ipt1
                Else
                    TabY(0) = (PB - ipt1) / 2
                    TabY(1) = (PB - ipt1) / 2 + ipt1
                End If
            Else
                If FLI > 0.0# Then
                    TabY(0) = FLI
                    TabY(1) = FLI + ipt1
                Else
                    TabY(0) = (PB - ipt1) / 2
                    TabY(1) = (PB - ipt1) / 2 + ipt1
                End If
            End If
            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)

            ' Code 7 hides both entry 2 and entry 3, while 4 hides only entry 2 and 6 hides only
            ' entry 3.
            If ATT1 = 4 Or ATT1 = 5 Or ATT1 = 7 Then
                ' Ala in banda a contatto flangia Inferiore
                ObjList(2).Layer = LayHidd
            End If

            If ATT1 = 5 Or ATT1 = 6 Or ATT1 = 7 Then
                ' Ala in banda a contatto flangia superiore
                ObjList(3).Layer = LayHidd
            End If
            If ObjList.Count > 5 Then
                ObjList(4).Layer = LayMat
                ObjList(5).Layer = LayMat
            End If
        End If

        Return ObjList
    End Function

    ''' <summary>
    ''' The ATT2=0 table matches the other routines. The other branch places the band against one
    ''' edge instead of centring it.
    ''' </summary>
    Private Function Ltdef_us(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, _
ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim TabY(1) As Double
        Dim ipt1 As Double
        If ATT2 = 0 Then
            ReDim TabY(3)
            If TS > TF / 2 Then
                FLI = 0.0#
                FRE = 0.0#
            End If
            If FLI > 0.0# Or FRE > 0.0# Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(5)
                    TabY(3) = TS
                    TabY(4) = PH - TS
                    TabY(5) = PH
                Else
                    TabY(3) = PH
                End If
            Else
                TabY(3) = PH
            End If
            TabY(0) = TF
            TabY(1) = PH / 2
            TabY(2) = PH - TF
            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)
            ' Elementi Baricentrici
            ObjList(3).Layer = LayCent
            ' Codes 5 and 6 hide entries 2 and 4 together.
            If ATT1 = 5 Or ATT1 = 6 Then
                ' Ala in banda a contatto flangia Superiore
                ObjList(2).Layer = LayHidd
                ObjList(4).Layer = LayHidd
            End If
            If ObjList.Count > 6 Then
                ' Elementi in CLS
                ObjList(5).Layer = LayMat
                ObjList(6).Layer = LayMat
            End If
        Else
            ' Here FRE only gates the wide case; the offsets use FLI and PB. For PB=200, FLI=20,
            ' FRE=30 and TS=10, ipt1 is 180 and TabY is 20, 30, 190, 200.
            ipt1 = TS
            If FLI > 0.0# Or FRE > 0.0# Then
                If (PB - FLI - FRE) / 2 > TS Then
                    ReDim TabY(3)
                    ipt1 = PB - FLI
                    TabY(1) = FLI + TS
                    TabY(2) = PB - TS
                    TabY(3) = PB
                Else
                    TabY(1) = PB
                End If
            Else
                TabY(1) = PB
            End If

            ' In the narrow case this gives PB-TS, so the table is PB-TS, PB. For example, it is
            ' 190, 200 when PB=200 and TS=10.
            TabY(0) = PB - ipt1
            ObjList = Pside(ObjList, TabY, PtOffset, Nothing)

            ' Entry 2 is moved to LayHidd for every ATT1 value in this branch.
            ObjList(2).Layer = LayHidd
            If ObjList.Count > 4 Then
                ObjList(3).Layer = LayMat
                ObjList(4).Layer = LayMat
            End If
        End If

        Return ObjList
    End Function

    ''' <summary>
    ''' Returns ObjList as received, without calling Pside or changing any layer.
    ''' </summary>
    Private Function Ltdef_x(ByVal ObjList As ArrayList, ByVal PB As Double, ByVal PH As Double, ByVal TS As Double, ByVal TF As Double, _
ByVal FLI As Double, ByVal FRE As Double, ByVal ATT1 As Integer, ByVal ATT2 As Integer, ByVal PtOffset) As ArrayList

        Dim TabY(3) As Double

        Return ObjList
    End Function

    ' -------------------------------------------------------------------------------------------- 
    ' Initializes AcadManaged and Application level objects   
    ' -------------------------------------------------------------------------------------------- 
    Private Sub AcadInit()

        ' connects to .NET automation client   
        Try

            ' On failure the application is started and made visible. A second failure leaves no
            ' application and no document, which the callers check for.
            Acad = CType(GetObject(, "BricscadApp.AcadApplication"), AcadApplication)
            ' Any exception here, including one from ActiveDocument, also leads to starting a new
            ' instance.
            AcDoc = Acad.ActiveDocument
        Catch ex As Exception
            Try

                Acad = CType(CreateObject("BricscadApp.AcadApplication"), AcadApplication)
                AcDoc = Acad.ActiveDocument
                Acad.Visible = True
            Catch ex2 As Exception
                ' Both are cleared because Acad may already be set when ActiveDocument throws.
                Acad = Nothing
                AcDoc = Nothing
            End Try
        End Try

    End Sub
    ' -------------------------------------------------------------------------------------------- 



End Module
