' Draws a steel profile along a base polyline in the active GrxCAD drawing and returns the cut
' points that CutP produces. MbaProfil3 unpacks a flat ArrayList and forwards the values to
' MbaProfil2. MbaProfil2 fills in missing dimensions, prepares the MBA_DEF layer and the material
' layers, and turns the ATTR1/ATTR2 codes into the module-level ATT1/ATT2. With KopfPl 0 it takes
' or picks a base polyline, copies it onto MBA_DEF, passes both to the Ltdef_ routine chosen by
' TY, and hands the result to CutP. With KopfPl 1, which is set when USERI5 is 2 on entry, it
' stores the values as AutoLISP variables and runs MBA_KP instead.
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports gcadApp = GrxCAD.ApplicationServices.Application
Imports System.Math
Imports GrxCAD.EditorInput
Imports GrxCAD.GraphicsInterface
Imports GrxCAD.Runtime
Imports GrxCAD.Colors

Imports GcadVbaLib

Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft
Imports Keyboard = Microsoft.VisualBasic.Devices.Keyboard
Imports System.Runtime.InteropServices.Marshal

Imports CalneRex.MbaLib	'Imports der Standardroutienen MBA-Lib
Imports CalneRex.basInit	'Imports der MBA Standardroutinen
Imports System.Runtime.InteropServices

Partial Module MbaProfil
	''' <summary>
	''' Set to AcDoc on each MbaProfil2 call; all later document access in the module goes through
	''' it, except the USERI5 reset.
	''' </summary>
	Dim MyDoc As GcadDocument
    ''' <summary>
    ''' Set to 1 only when the second line of mbp_profil.ini is "1", and to 0 only when reading that
    ''' file fails; otherwise it keeps its value from an earlier call.
    ''' </summary>
    Dim Bp As Integer	'Bauteile Fuellen
	''' <summary>
	''' Derived in MbaProfil2: ATT2 is 1 when ATTR1 exceeds 4, and ATT1 reaches 4..7 only when ATTR2
	''' is nonzero; values below 4 stop the drawing.
	''' </summary>
	Dim ATT1, ATT2 As Integer	'Attribute Extern oder Intern
	''' <summary>
	''' Taken from USERI5 on each call, with 2 folded to 1; when it is 1, MbaProfil2 forces ATTR2 to
	''' 1.
	''' </summary>
	Public Gelander As Integer	' 1= Traeger ist Gelander
	''' <summary>
	''' 1 only when USERI5 was 2 on entry; it selects the MBA_KP command path instead of drawing the
	''' profile here.
	''' </summary>
	Public KopfPl As Integer	'Kopfplatte erzeugen = 1
	''' <summary>
	''' Both are reset to 0 at the start of every MbaProfil2 call.
	''' </summary>
	Dim ZHO, ZO As Integer		'ZuHoch ZuTief
	''' <summary>
	''' Copy of the NH argument from the latest MbaProfil2 call.
	''' </summary>
	Dim NH1 As String	'Normteilhersteller
	'----
    'keep following layer-names unique, and keep the SUB MbaProfil3 in sync with SUB MbaProfil2
    Dim LayCont As String
	''' <summary>
	''' Each layer name is rebuilt from MAT plus a fixed suffix on every call, e.g. MAT "S235" gives
	''' "S235_CONT", "S235_EDGE" and so on.
	''' </summary>
	Dim LayEdge As String
	Dim LayHidd As String
	Dim LayMat As String
	Dim LayHatch As String
	Dim LayText As String
	Dim LayCent As String
	''' <summary>
	''' Falls back to the name in LayCent when the dots layer does not exist.
	''' </summary>
	Dim LayDots As String


    ''' <summary>
    ''' Reads at least 19 entries by index and forwards them positionally to MbaProfil2, which
    ''' discards the returned cut list. Entries 3–7 and 17–18 go through CDbl, and entries 8, 9 and
    ''' 14–16 go through CInt.
    ''' </summary>
    Public Sub MbaProfil3(ByVal ArrList As ArrayList)
        Try
            Dim BE, MAT, TEXT As String
            BE = ArrList(0).ToString
            MAT = ArrList(1).ToString
            TEXT = ArrList(2).ToString
            Dim PH As Double = CDbl(ArrList(3))
            Dim TF As Double = CDbl(ArrList(4))

            Dim FRE As Double = CDbl(ArrList(5))
            Dim FLI As Double = CDbl(ArrList(6))
            Dim RA As Double = CDbl(ArrList(7))

            Dim W2 As Integer = CInt(ArrList(8))
            Dim W1 As Integer = CInt(ArrList(9))
            Dim NH As String = ArrList(10).ToString
            Dim SCH As String = ArrList(11).ToString
            Dim TXT As String = ArrList(12).ToString
            Dim EX As String = ArrList(13).ToString

            Dim ATTR1 As Integer = CInt(ArrList(14))
            Dim ATTR2 As Integer = CInt(ArrList(15))
            Dim W3 As Integer = CInt(ArrList(16))

            Dim PB As Double = CDbl(ArrList(17))
            Dim TS As Double = CDbl(ArrList(18))
            MbaProfil2(BE, MAT, TEXT, PH, TF, FRE, FLI, RA, W2, W1, NH, SCH, TXT, EX, ATTR1, ATTR2, W3, PB, TS)


        Catch exc As GrxCAD.Runtime.Exception
            ' Only GrxCAD runtime exceptions are caught and shown here. A list that is too short,
            ' or a failed CDbl/CInt conversion, raises other exception types that reach the
            ' caller.
            MsgBox("MBAProfile-3: " + Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the CutP list, an empty list on the MBA_KP path, or Nothing in three cases: GrxCAD
    ''' is unavailable, the base pick yields nothing, or ATT1 ends below 4. PtList, BaseObject and
    ''' Pto choose the base polyline and start point, while PtList2 and Dyn only pass through to
    ''' CutP.
    ''' </summary>
    Public Function MbaProfil2(ByVal BE As String, ByVal NH As String, ByVal TY As String, ByVal PH As Double, ByVal PB As Double, _
     ByVal TS As Double, ByVal TF As Double, ByVal RA As Double, ByVal ATTR1 As Integer, ByVal ATTR2 As Integer, ByVal MAT As String, _
     ByVal SCH As String, ByVal TXT As String, ByVal EX As String, Optional ByVal W1 As Integer = 0, Optional ByVal W2 As Integer = 0, _
     Optional ByVal W3 As Integer = 0, Optional ByVal FLI As Double = 0, Optional ByVal FRE As Double = 0, Optional ByVal PtList As Double() = Nothing, _
     Optional ByVal PtList2 As Double() = Nothing, Optional ByVal BaseObject As Object = Nothing, Optional ByVal Pto As Object() = Nothing, Optional ByVal Dyn As Boolean = True) As ArrayList
        Debug.Print("Start_MBAProfil2: " & Now().ToString)
        Dim ProfilCuts As ArrayList	'Array uebergabe der CutPts
        Dim RadP As Double = PB / 2
        ZHO = 0
        ZO = 0
        NH1 = NH
        ProfilCuts = New ArrayList
        Dim MBP3 As New ArrayList
        MAT = CheckMat(MAT)
        ' For the listed types a missing wall thickness defaults to 2, and then the four
        ' dimensions fill each other. For example, TY "R" with PH 80, PB 0, TS 0 and TF 0 gives TS
        ' 2, PB 80 and TF 2.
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
        If PB = 0 Then PB = PH
        If TF = 0 Then TF = TS
        If PH = 0 Then PH = PB
        If TS = 0 Then TS = TF

        '1. ACAD-Dokumentauswahl 

        AcadInit()
        ' Exit Function leaves the return value as Nothing.
        If Acad Is Nothing Then Exit Function

        MyDoc = AcDoc
        AcadActivate()


        ' Any SORTENTS value above 95 becomes 99, and every other value becomes 3.
        Dim DocSort As Integer = MyDoc.GetVariable("SORTENTS")
        If DocSort > 95 Then MyDoc.SetVariable("SORTENTS", 99) Else MyDoc.SetVariable("SORTENTS", 3)
        MyDoc.SetVariable("CMDECHO", 0)
        ' An existing MBA_DEF is switched on and thawed so the construction copy placed there is
        ' visible. A new MBA_DEF gets color 43 and is excluded from plotting.
        If CheckLayer("MBA_DEF", MyDoc, False) Then
            Dim MyLayer As Object = MyDoc.Layers.Item("MBA_DEF")
            MyLayer.LayerOn = True
            MyLayer.Freeze = False
        Else
            Dim MyLayer As Object = MyDoc.Layers.Add("MBA_DEF")
            MyLayer.color = 43
            MyLayer.Plottable = False
        End If

        'ATTRIBUT-Richtig
        If W1 = 0 And W2 > 0 Then W1 = W2 : W2 = 0
        ' Together with the line above, moves the first positive value of W2 or W3 into W1. For
        ' example, W1 0, W2 0, W3 5 becomes W1 5, W3 0.
        If W1 = 0 And W3 > 0 Then W1 = W3 : W3 = 0

        ' USERI5 is read once here and cleared to 0 three lines later, so it affects only this
        ' call.
        Gelander = MyDoc.GetVariable("USERI5")
        If Gelander = 2 Then Gelander = 1 : KopfPl = 1 Else KopfPl = 0
        If Gelander = 1 Then ATTR2 = 1
        Common.AcDoc.SetVariable("USERi5", 0)

        'RR-Transfer auf UP,DOWN Variable
        If ATTR1 > 4 Then ATT2 = 1 Else ATT2 = 0
        ' ATT2 was already derived from the original ATTR1, so this default of 1 does not change
        ' it.
        If ATTR1 = 0 Then ATTR1 = 1
        ATT1 = 0

        ' Maps ATTR1 1..8 to ATT1. With ATTR2 0 the result is at most 3; with ATTR2 nonzero it is
        ' 4..7. For example, ATTR1 6 and ATTR2 1 give ATT1 6 and ATT2 1, while an ATTR1 outside
        ' 1..8 leaves ATT1 at 0.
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

        Dim ErstPt As Object = Nothing
        Dim PG As GcadVbaLib.GcadLWPolyline = Nothing
        Dim EPoly As GcadVbaLib.GcadLWPolyline = Nothing
        ' Only ATT1 values 4..7 are drawn, so ATTR2 must be nonzero, or Gelander must be set, for
        ' the call to continue.
        If ATT1 < 4 Then MsgBox("No Function", MsgBoxStyle.SystemModal) : Return Nothing

        ' On the MBA_KP path PG stays unset, which is harmless because the drawing branch below
        ' also requires KopfPl 0.
        If KopfPl = 0 Then
            ' Kopfplatte erzeugen,normale Start
            If Not IsNothing(PtList) Then	'With support of a pointlist (PtList)
                ' Builds a new polyline from the flat vertex list, then derives ErstPt from it
                ' with GetOPoint.
                PG = MyDoc.ModelSpace.AddLightWeightPolyline(PtList)
                ErstPt = GetOPoint(PG, 1, 200)
            Else
                If IsNothing(BaseObject) Then
                    ' MbaBaseline returns the polyline at index 0 and a point at index 1; an empty
                    ' first slot ends the call with Nothing.
                    Dim BaseArray As Object = MbaBaseline()
                    If BaseArray(0) Is Nothing Then Return Nothing
                    PG = BaseArray(0)
                    ErstPt = BaseArray(1)
                Else
                    PG = BaseObject 'With this object you can give the function a existing polyline, from outside the function (BaseObject)
                    ErstPt = GetOPoint(PG, 1, 200)
                End If
            End If
        End If
        ' An explicit Pto overrides the start point from any of the sources above.
        If Not IsNothing(Pto) Then ErstPt = Pto
        Dim inifile As String = AppPath + "\mbp_profil.ini"

        ' Only the second line of the file counts. A file with fewer lines leaves TestText as
        ' Nothing, which is not "1".
        If IO.File.Exists(inifile) Then
            Try
                Using objReader As New System.IO.StreamReader(inifile)
                    Dim TestText As String = ""
                    Dim tee As Integer = 0
                    Do
                        TestText = objReader.ReadLine()
                        tee = tee + 1
                    Loop Until tee > 1
                    If TestText = "1" Then
                        Bp = 1
                    End If
                    objReader.Close()
                End Using
            Catch Filerr As System.Exception
                Bp = 0
            End Try
        End If
        Dim Cla As String = MyDoc.GetVariable("CLAYER")

        LayCont = MAT & "_CONT"
        LayEdge = MAT & "_EDGE"
        LayHidd = MAT & "_HIDD"
        LayMat = MAT & "_MAT_HIDD"
        LayHatch = MAT & "_HATCH"
        LayText = MAT & "_TEXT"
        LayCent = MAT & "_CENT"
        LayDots = MAT & "_DOTS"

        ' The result of CheckLayer is ignored for these layers. Only the hidden material layer is
        ' created when missing, with linetype HIDDEN and color 9.
        CheckLayer(LayCont, MyDoc, False)
        CheckLayer(LayEdge, MyDoc, False)
        CheckLayer(LayHidd, MyDoc, False)
        If Not CheckLayer(LayMat, MyDoc, False) Then CreateLayer(LayMat, "HIDDEN", 9, True)
        CheckLayer(LayHatch, MyDoc, False)
        CheckLayer(LayText, MyDoc, False)
        CheckLayer(LayCent, MyDoc, False)
        If Not CheckLayer(LayDots, MyDoc, False) Then LayDots = LayCent

        If ATT1 < 4 Then MsgBox("No Function", MsgBoxStyle.SystemModal) : Return Nothing
        If ATT1 > 3 And KopfPl = 0 Then
            Dim pp As Double() = CType(PG.Coordinates, Double())
            Dim PMIN, PMAX As Double()
            ReDim PMIN(1)
            ReDim PMAX(1)

            Dim pp1(2), pp2(2) As Double
            PMIN(0) = pp(0)
            PMIN(1) = pp(1)
            PMAX(0) = pp(pp.Length - 1)
            PMAX(1) = pp(pp.Length - 2)
            Dim EP1 As Double
            EP1 = PH + 40
            If PMIN(0) < PMAX(0) Then pp1(0) = PMIN(0) - EP1 Else pp1(0) = PMAX(0) - EP1
            If PMIN(0) < PMAX(0) Then pp2(0) = PMAX(0) + EP1 Else pp2(0) = PMIN(0) + EP1
            If PMIN(1) < PMAX(1) Then pp1(1) = PMIN(1) - EP1 Else pp1(1) = PMAX(1) - EP1
            If PMIN(1) < PMAX(1) Then pp2(1) = PMAX(1) + EP1 Else pp2(1) = PMIN(1) + EP1
            pp1(2) = 0
            pp2(2) = 0

            ' The base polyline moves to layer 0, and its copy goes to MBA_DEF with linetype
            ' ByBlock. Both enter MBP3 in this order, at indices 0 and 1, before the type routine
            ' replaces the list.
            PG.Layer = "0" : PG.Update()

            EPoly = PG.Copy()
            EPoly.Layer = "MBA_DEF"
            EPoly.Linetype = "ByBlock"
            EPoly.Update()
            MBP3.Add(PG)
            MBP3.Add(EPoly)

            ' At most one routine runs per TY, and paired types share a routine. F and VKT pass an
            ' empty flag to Ltdef_f, RND passes its own name, and O passes its name to Ltdef_r. A
            ' TY not listed leaves MBP3 with only the two polylines for CutP.
            If TY = "I" Then MBP3 = Ltdef_i(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "IO" Then MBP3 = Ltdef_i(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "T" Then MBP3 = Ltdef_t(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "TO" Then MBP3 = Ltdef_t(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "F" Then MBP3 = Ltdef_f(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt, "")

            If TY = "L" Then MBP3 = Ltdef_l(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "LO" Then MBP3 = Ltdef_l(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "U" Then MBP3 = Ltdef_u(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "UO" Then MBP3 = Ltdef_u(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "R" Then MBP3 = Ltdef_r(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt, "")
            If TY = "O" Then MBP3 = Ltdef_r(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt, TY)

            If TY = "RND" Then MBP3 = Ltdef_f(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt, TY)
            If TY = "VKT" Then MBP3 = Ltdef_f(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt, "")

            If TY = "Z" Then MBP3 = Ltdef_z(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "HS" Then MBP3 = Ltdef_h(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "US" Then MBP3 = Ltdef_uh(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "LK" Then MBP3 = Ltdef_l(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "UK" Then MBP3 = Ltdef_u(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "ZH" Then MBP3 = Ltdef_zh(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "UH" Then MBP3 = Ltdef_uh(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)
            If TY = "HH" Then MBP3 = Ltdef_hh(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            If TY = "LX" Then MBP3 = Ltdef_lx(MBP3, PB, PH, TS, TF, FLI, FRE, ATT1, ATT2, ErstPt)

            Dim CPDist As Double = 0
            ' ATTR1 above 4 (ATT2 1) uses the width PB as the cut distance; otherwise the height
            ' PH is used.
            If ATT2 = 1 Then CPDist = PB Else CPDist = PH
            Debug.Print("Start_CutP: " & Now().ToString)
            ' CutP receives the edge layer and the tag "PR", and its list becomes the return
            ' value.
            ProfilCuts = CutP(MBP3, "", "", CPDist, ATT1.ToString, ATT2.ToString, LayEdge, NH, PtList2, "PR", Dyn)
            Debug.Print("End_CutP: " & Now().ToString)
        ElseIf KopfPl = 1 Then
            ' The invariant culture always writes a decimal point, e.g. PB 12.5 is sent as 12.5
            ' and not 12,5, which keeps each setq expression readable under decimal-comma
            ' cultures. MBA_KP then runs with these variables set, and ProfilCuts stays empty.
            MyDoc.SendCommand("(setq TY """ + TY + """)" + vbCr)
            MyDoc.SendCommand("(setq PB " & PB.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq PH " & PH.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq TS " & TS.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq TF " & TF.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq FLI " & FLI.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq FRE " & FRE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")" + vbCr)
            MyDoc.SendCommand("(setq ATT1 " + ATT1.ToString + ")" + vbCr)
            MyDoc.SendCommand("(setq ATT2 " + ATT2.ToString + ")" + vbCr)
            MyDoc.SendCommand("(setq W1 " + W1.ToString + ")" + vbCr)
            MyDoc.SendCommand("(setq W2 " + W2.ToString + ")" + vbCr)
            MyDoc.SendCommand("MBA_KP" + vbCr)
        End If
        Debug.Print("End_MBAProfil2: " & Now().ToString)
        Return ProfilCuts
    End Function

End Module
