' Drives a ZWCAD drawing dialog for drill holes through COM automation. The checkbox handlers and
' BlLoop keep paired flags in step: the Boolean ML, Se, Sa, DrillSec and GW, and the Integer MlA,
' SeA, SaA, DsA and GwA. Start1 maps the Integer flags to a preview bitmap raised through LoadBmp.
' Button1_Click attaches to the running ZWCAD instance, creates a named group, reads the
' checkboxes, takes the insertion point through Nimm_Obj, then calls Loch or LochSchnitt and, when
' wanted, Bemassung. For editing, BtnEdit_Click calls BoreEdit, which restores a selected hole
' block's settings through BlLoop and keeps the block in ObjTemp and its insertion point in Ptemp,
' so the next Button1_Click deletes that block and redraws at the same point.
Option Explicit On
Imports System.Math
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Colors
Imports TELVOVAN_Lib.TELVOVAN_Lib

Public Class clsWelding


    ''' <summary>
    ''' Filled by ACADINIT and Button1_Click from the running "ZWCAD+.Application" instance; most
    ''' drawing code reads myDoc, so ACADINIT must run before it.
    ''' </summary>
    Public myApp As ZWCAD.ZcadApplication
    Public myDoc As ZWCAD.ZcadDocument
    Public Einteilung As Integer = 0 'wenn 1 dann aus TELVOVAN-Einteilung heraus sonst 0

    Public BL_NAME As String

    ''' <summary>
    ''' DurchM is applied as a half width in Bemassung: its extension points lie at P1.x ± DurchM,
    ''' so the measured distance is 2 * DurchM. DurchMSa plays the same role for the countersink.
    ''' </summary>
    Public DurchM, DurchMSa, DurchGew, DurchGewKern As Double

    Public Punkt1(2) As Double
    Public ErsterPunkt(2) As Double
    ''' <summary>
    ''' P1 is the hole's insertion point. Nimm_Obj copies Ptemp into it while editing, and both
    ''' Bemassung and Winkel measure from it.
    ''' </summary>
    Public PT As Object, P1(2), P2(2) As Double
    Public PTw1, PTw2 As Object
    Public radWin As Double
    Public TLang As Object
    Public AoS As Integer = 1 'Ansicht und Schnitt aktiv oder nicht
    Public PSG As Boolean            ' True: Schweißgebot existiert
    Public DrillSec As Boolean = False 'menu entry Hidden Lines
    ''' <summary>
    ''' CBVerdeckt_CheckedChanged sets DsA to 1 when DrillSec is True and to 0 otherwise. Start1
    ''' branches on that Integer, not on DrillSec.
    ''' </summary>
    Public DsA As Integer = 1 'wenn DrillSec gleich 1, dann DsA =0
    Public HoleLenght As String 'speichert Bohrungstiefe für Bemassung

    Public BKSWinkel As Double = 0.0

    Public ML As Boolean ' True: Mittellinie An, False: aus
    ''' <summary>
    ''' CBMLinie_CheckedChanged and Button1_Click set MlA to 1 when ML is True and to 0 otherwise.
    ''' </summary>
    Public MlA As Integer = 1 'wenn ML an dann MlA = 0

    Public GW As Boolean ' True: Gewinde Ja, nein
    Public GwA As Integer = 1

    Public Se As Boolean ' True: Senkbohrung Ja, nein
    Public SeA As Integer = 1

    Public Sa As Boolean ' True: Sackloch Ja, nein Winkelspitze
    Public SaA As Integer = 1
    Public Bem As Boolean = False
    Public BemA As Integer = 1
    Public Bohr As ZWCAD.ZcadBlockReference

    '--------------------------------------------------------------
    Public BlkName As String = ""
    Private blkname2 As String = ""
    ''' <summary>
    ''' DM and DM2 are the core and countersink diameters, and W1 and W2 the tip and countersink
    ''' angles in radians, as used by the Berechnung helpers through System.Math.
    ''' </summary>
    Private L1, L2, W1, W1t, W2, W2t, W, CHyp, CHypSenk, DM, DM2 As Double
    Private bkatemp As Double = 0
    Private GSe As Double = 0

    ''' <summary>
    ''' Set by BtnEdit_Click and cleared by BoreEdit when nothing usable is picked. While True,
    ''' Button1_Click deletes ObjTemp and Nimm_Obj takes P1 from Ptemp.
    ''' </summary>
    Public InBearbeitung As Boolean = False '^^^^^^^
    Public Ptemp(2) As Double
    Public Ptemp2(2) As Double
    ''' <summary>
    ''' The hole block reference chosen in BoreEdit; Button1_Click deletes it before redrawing.
    ''' </summary>
    Public ObjTemp As ZWCAD.ZcadEntity = Nothing '^^^^^^
    Private AcGrpSection As ZWCAD.ZcadGroup
    ''' <summary>
    ''' Slots for up to five rotated dimensions collected by BoreEdit, in selection order.
    ''' BtnEdit_Click resets them to Nothing before every edit.
    ''' </summary>
    Private dimtemp As ZWCAD.ZcadDimension = Nothing
    Private dimtemp2 As ZWCAD.ZcadDimension = Nothing
    Private dimtemp3 As ZWCAD.ZcadDimension = Nothing
    Private dimtemp4 As ZWCAD.ZcadDimension = Nothing
    Private dimtemp5 As ZWCAD.ZcadDimension = Nothing
    Private tempname As String '^^^^^
    Private txWelding As String = "Schweissung"
    Private txFirstPoint As String = "Einfügepunkt wählen: "
    Private txfirstDrillPoint As String = "Startpunkt der Bohrung"
    Private txlastDrillPoint As String = "Endpunkt der Bohrung"
    Private txTitle As String = "TELVOVAN Einteilung"
    Public MsgTitel As String = txTitle
    Private txAutoCADErr As String = "AutoCAD reagiert nicht"
    Private txBore As String = "ANTLOG-Bohrung"
    Private txFailObject As String = "Kein gültiges Objekt ausgewählt"
    Private txFailLenght As String = "L2 kann nicht grösser als L1 sein"

    Public Event LoadBmp(PreBmp As Drawing.Bitmap)
    Public Event SendBlockname(Blkname As String)
#Region "Private Sub"
    Public Sub Start()

    End Sub
    ''' <summary>
    ''' Picks the preview bitmap from the Integer flags. The letter comes from MlA and DsA: GA for
    ''' 1/0, GB for 1/1, GC for 0/0, GD for 0/1. With AoS = 1 and GwA = 1 the suffix is _01 when SeA
    ''' = 0 and _02 otherwise. With AoS = 0 the suffix comes from SeA and SaA: 1/1 gives _06, 1/0
    ''' gives _05, 0/1 gives _04, 0/0 gives _03. Example: AoS 0, SeA 1, SaA 0, MlA 0, DsA 1 raises
    ''' GD_05. Any other AoS/GwA combination raises no event.
    ''' </summary>
    Public Sub Start1()


        If AoS = 1 And GwA = 1 Then
            If SeA = 0 Then
                If MlA = 1 Then
                    If DsA = 0 Then
                        RaiseEvent LoadBmp(My.Resources.Resources.GA_01)
                    Else
                        RaiseEvent LoadBmp(My.Resources.Resources.GB_01)
                    End If
                Else
                    If DsA = 0 Then
                        RaiseEvent LoadBmp(My.Resources.Resources.GC_01)
                    Else
                        RaiseEvent LoadBmp(My.Resources.Resources.GD_01)
                    End If
                End If
            Else
                If MlA = 1 Then
                    If DsA = 0 Then
                        RaiseEvent LoadBmp(My.Resources.Resources.GA_02)
                    Else
                        RaiseEvent LoadBmp(My.Resources.Resources.GB_02)
                    End If
                Else
                    If DsA = 0 Then
                        RaiseEvent LoadBmp(My.Resources.Resources.GC_02)
                    Else
                        RaiseEvent LoadBmp(My.Resources.Resources.GD_02)
                    End If
                End If
            End If
        ElseIf AoS = 0 Then
            If SeA = 1 Then '--> Senkloch
                If SaA = 1 Then '--> Sackloch
                    If MlA = 1 Then
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GB_06)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GA_06)
                        End If
                    Else
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GD_06)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GC_06)
                        End If
                    End If ' "Senkloch Sackloch" Schnitt MLinie
                Else
                    If MlA = 1 Then
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GB_05)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GA_05)
                        End If
                    Else
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GD_05)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GC_05)
                        End If
                    End If
                End If ' "Senkloch Spitzenwinkel" Schnitt MLinie
            Else
                If SaA = 1 Then '--> Sackloch
                    If MlA = 1 Then
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GB_04)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GA_04)
                        End If
                    Else
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GD_04)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GC_04)
                        End If
                    End If ' "Sackloch Spitzenwinkel" Schnitt MLinie
                Else
                    If MlA = 1 Then
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GB_03)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GA_03)
                        End If
                    Else
                        If DsA = 1 Then
                            RaiseEvent LoadBmp(My.Resources.Resources.GD_03)
                        Else
                            RaiseEvent LoadBmp(My.Resources.Resources.GC_03)
                        End If
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Einteilung = 1 marks calls coming from the TELVOVAN-Einteilung; Button1_Click then skips
    ''' Bemassung.
    ''' </summary>
    Public Sub GetAttrifromBlock(bodim As Object)
        ' The Finally block resets Einteilung even when BlLoop throws on a malformed string, so
        ' later button clicks do not run in Einteilung mode.
        Einteilung = 1
        Try
            BlLoop(bodim)
        Finally
            Einteilung = 0
        End Try
    End Sub
    ''' <summary>
    ''' Button1_Click catches its own exceptions, so Einteilung is always set back to 0 here.
    ''' BlkName is sent to listeners only after drawing has been attempted.
    ''' </summary>
    Public Sub CreateBlock()
        Einteilung = 1
        Button1_Click(Nothing, Nothing)
        RaiseEvent SendBlockname(BlkName)
        Einteilung = 0
    End Sub
    ''' <summary>
    ''' The order matters. Flags are refreshed from the checkboxes first. An edited block is deleted
    ''' before Nimm_Obj runs, so Nimm_Obj still sees InBearbeitung = True and reuses Ptemp. Only
    ''' then is InBearbeitung cleared and the hole drawn.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDraw.Click

        Try

            myApp = GetObject(, "ZWCAD+.Application")
            myDoc = myApp.ActiveDocument


            Dim Seg As Object
            Dim Vertices As Object
            Dim start_sen As Object


            Dim i As Integer
            ' PICKSTYLE 1 turns on group selection, so picking one member of the hole's group
            ' selects the whole group.
            myDoc.SetVariable("PICKSTYLE", 1)

            Try
                ' USERi1 serves as a drawing-wide counter, so each group gets a distinct name of
                ' the form "SE<counter>_yyMMddHHmmss". If this fails, only a message is shown, and
                ' AcGrpSection keeps its previous value.
                Dim tempvar = myDoc.GetVariable("USERi1")
                myDoc.SetVariable("USERi1", tempvar + 1)
                AcGrpSection = myDoc.Groups.Add("SE" & tempvar & "_" & Format(Now, "yyMMddHHmmss").ToString)

            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.SystemModal, Nothing)
            End Try
            ' Each checkbox sets both its Boolean flag and the matching 1/0 Integer that Start1
            ' reads. Example: CBSackloch checked gives Sa = True and SaA = 1.
            If CBSackloch.Checked = True Then

                Sa = True
                SaA = 1
            Else
                Sa = False
                SaA = 0

            End If
            If CBSenkloch.Checked = True Then

                Se = True
                SeA = 1
            Else
                Se = False
                SeA = 0

            End If
            If CBMLinie.Checked = True Then

                ML = True
                MlA = 1
            Else
                ML = False
                MlA = 0
            End If
            If CBGewinde.Checked = True Then
                GW = True
                GwA = 1
                ' Kernloch runs only when a thread is selected, before the hole is drawn.
                Call Kernloch()
            Else
                GW = False
                GwA = 0
            End If


            ' ObjTemp is the block found by BoreEdit; deleting it here means the redraw replaces
            ' the old hole instead of adding a second one.
            If InBearbeitung = True Then
                ObjTemp.Delete()
                ObjTemp = Nothing
            End If

            Nimm_Obj()
            InBearbeitung = False
            Call ACADINIT()
            If CBAnsicht.Checked = True Then 'Ansicht
                Call Loch()
            Else
                Call LochSchnitt()
            End If


            If Einteilung = 1 Then

                Call Start()
            End If
            ' Dimensions are added only in normal dialog use. While called from CreateBlock or
            ' GetAttrifromBlock, Einteilung is 1 and Bemassung is skipped.
            If Bem = True And Einteilung = 0 Then
                Call Bemassung()
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the active document in Common.AcDoc, which Winkel uses. In edit mode it copies the
    ''' saved insertion point Ptemp into P1.
    ''' </summary>
    Public Sub Nimm_Obj()


        myApp = GetObject(, "ZWCAD+.Application")

        Dim PickedPoint As ZwSoft.ZwCAD.Geometry.Point3d
        Dim DrillReference As ZWCAD.ZcadBlockReference
        Dim WS As String
        Dim prop1, prop2, prop3 As String


        Common.AcDoc = myApp.ActiveDocument

        If InBearbeitung = True Then P1 = Ptemp : GoTo ab1

ab1:
        PickedPoint = New ZwSoft.ZwCAD.Geometry.Point3d(0, 0, 0)

    End Sub
    Public Sub Loch()

    End Sub
    Public Structure LayerTyp
        Dim currLayer As String
        Dim contLayer As String
        Dim centLayer As String
        Dim hiddLayer As String
        Dim hatchLayer As String
        Dim textLayer As String
    End Structure
    ''' <summary>
    ''' Resolves the layer set for the section view and bumps the USERi1 counter again. When USERS3
    ''' is "OFF" or empty, layers derive from the first two characters of the active layer. Example:
    ''' "ST01" gives ST_EDGE, ST_CENT and ST_HATCH, or ST_HIDD for contours when DrillSec is True. A
    ''' layer starting with "DI" is used as is for contour, centre and hatch. Any other USERS3 value
    ''' is used as the prefix for the _EDGE and _CENT layers.
    ''' </summary>
    Public Sub LochSchnitt()      ' Bohren
        ACADINIT()

        Dim tmplayer2 As Object
        Dim tmplayer As New LayerTyp
        Dim currlayer As ZWCAD.ZcadLayer = myDoc.ActiveLayer
        Dim tempvar As Object = myDoc.GetVariable("USERS3")
        Dim tempvar2 As Object = myDoc.GetVariable("USERi1")
        myDoc.SetVariable("USERi1", tempvar2 + 1)

        If tempvar = "OFF" OrElse tempvar = "" Then
            currlayer = myDoc.ActiveLayer
            tmplayer.currLayer = currlayer.Name
            If Mid(currlayer.Name, 1, 2) = "DI" Then
                tmplayer.contLayer = currlayer.Name
                tmplayer.centLayer = currlayer.Name
                tmplayer.hatchLayer = currlayer.Name
            Else
                If DrillSec = True Then
                    tmplayer.contLayer = Mid(currlayer.Name, 1, 2) & "_HIDD"
                    tmplayer.centLayer = Mid(currlayer.Name, 1, 2) & "_CENT"
                    ' With hidden lines and a thread, the hatch goes on the same _HIDD layer as
                    ' the contours. Without a thread, hatchLayer stays unset.
                    If GW = True Then
                        tmplayer.hatchLayer = tmplayer.contLayer
                    End If
                Else
                    tmplayer.contLayer = Mid(currlayer.Name, 1, 2) & "_EDGE"
                    tmplayer.centLayer = Mid(currlayer.Name, 1, 2) & "_CENT"
                    tmplayer.hatchLayer = Mid(currlayer.Name, 1, 2) & "_HATCH"
                End If
            End If
        Else
            tmplayer.contLayer = tempvar & "_EDGE"
            tmplayer.centLayer = tempvar & "_CENT"
        End If

        ' Path of zp.dwg beside the application executable.
        BL_NAME = My.Application.Info.DirectoryPath & "\zp.dwg"

    End Sub
    ''' <summary>
    ''' Adds rotated dimensions below the insertion point on layer "DIM_Auto_ISO-N", at angle
    ''' BKSWinkel. These dimtemp variables are locals, so the class-level dimtemp fields filled by
    ''' BoreEdit are left untouched.
    ''' </summary>
    Public Sub Bemassung()
        Dim DimRef(2) As Double
        Dim DimRefSa(2) As Double
        Dim DimRefLi(2) As Double
        Dim DimRefRe(2) As Double
        Dim dimtemp As ZWCAD.ZcadDimension = Nothing
        Dim dimtemp2 As ZWCAD.ZcadDimension = Nothing
        Dim dimtemp3 As ZWCAD.ZcadDimension = Nothing
        Dim dimtemp4 As ZWCAD.ZcadDimension = Nothing
        Dim dimtemp5 As ZWCAD.ZcadDimension = Nothing

        Dim dimStrBM As String
        Dim dimStrBM2 As String
        Dim DimRef2(2) As Double
        Dim NewXYZa(2) As Double
        Dim NewXYZb(2) As Double
        Dim NewXYZa2(2) As Double
        Dim NewXYZb2(2) As Double
        Dim DimRefL(2) As Double
        Dim DimRefR(2) As Double
        Dim DmrefS_1(2) As Double
        Dim DmrefS_2(2) As Double

        Dim sysvarFactor As Double
        Dim entities(0) As ZWCAD.ZcadEntity
        Dim entitylist As ArrayList = New ArrayList()

        ' ACADVER is compared with "19.0". Above it, the offset scales with the reciprocal of the
        ' current annotation scale; otherwise it scales with DIMSCALE.
        If myDoc.GetVariable("ACADVER") > "19.0" Then
            sysvarFactor = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
        Else
            sysvarFactor = 1.0 * myDoc.GetVariable("DIMSCALE")
        End If

        ' The hole diameter is dimensioned from P1.x - DurchM to P1.x + DurchM. The dimension line
        ' sits DurchM + 10*factor below P1, or DurchMSa + 10*factor when countersunk, to stay
        ' clear of the wider outline. Example: P1 = (100,50), DurchM = 5, factor 1 gives points x
        ' 95 and 105 and the line at y 35.
        DimRefLi(0) = P1(0) - DurchM
        DimRefLi(1) = P1(1)
        DimRefLi(2) = P1(2)
        DimRef(0) = P1(0) + DurchM
        DimRef(1) = P1(1)
        DimRef(2) = P1(2)
        DimRef2(0) = P1(0)
        If Se = False Then
            DimRef2(1) = P1(1) - (DurchM + 10 * sysvarFactor)
        Else
            DimRef2(1) = P1(1) - (DurchMSa + 10 * sysvarFactor)
        End If

        DimRef2(2) = P1(2)
        dimtemp = myDoc.ModelSpace.AddDimRotated(DimRef, DimRefLi, DimRef2, BKSWinkel)
        dimtemp.Layer = "DIM_Auto_ISO-N"
        dimtemp.Update()
        entitylist.Add(dimtemp)

        If Se = True Then
            DimRefL(0) = P1(0) - DurchMSa
            DimRefL(1) = P1(1)
            DimRefL(2) = P1(2)
            DimRefR(0) = P1(0) + DurchMSa
            DimRefR(1) = P1(1)
            DimRefR(2) = P1(2)
            DmrefS_1(0) = P1(0)
            ' The countersink dimension sits a further 7 + 2*factor below the first. With the
            ' example above that is y 35 - 9 = 26.
            DmrefS_1(1) = DimRef2(1) - (7 + 2 * sysvarFactor)
            DmrefS_1(2) = P1(2)

            dimtemp2 = myDoc.ModelSpace.AddDimRotated(DimRefR, DimRefL, DmrefS_1, BKSWinkel)
            dimtemp2.Layer = "DIM_Auto_ISO-N"
            dimtemp2.Update()
            entitylist.Add(dimtemp2)
        End If
        ' Without a countersink, DurchMSa is aligned to DurchM after dimensioning, so later uses
        ' of DurchMSa do not keep an old countersink width.
        If Se = False Then
            DurchMSa = DurchM
        End If
        '********************************************************
    End Sub
#End Region
#Region "Functions"
    ''' <summary>
    ''' Attaches to the running ZWCAD instance and refreshes myApp and myDoc. Error 429, raised when
    ''' no running instance can be obtained, gets the dedicated message; any other error shows its
    ''' number and description and is cleared.
    ''' </summary>
    Public Sub ACADINIT()

        On Error GoTo ErrorHandler

        myApp = GetObject(, "ZWCAD+.Application")
        If myApp.Visible = False Then
            MsgBox(txAutoCADErr, MsgBoxStyle.SystemModal, txTitle)
        End If
        myDoc = myApp.ActiveDocument
        Exit Sub
ErrorHandler:

        Select Case Err.Number
            Case 429
                ' Eweiterung o.ä. hintran gestellt
                MsgBox(txAutoCADErr, MsgBoxStyle.SystemModal, txTitle)
            Case Else
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, MsgTitel)
                Err.Clear()
        End Select
    End Sub
    ''' <summary>
    ''' Returns the angle of the vector P1→P2 by adding a temporary line to Common.AcDoc's model
    ''' space, reading its Angle in radians, and deleting it again. Nimm_Obj must have set
    ''' Common.AcDoc first. On error, a message is shown and the function returns its default value.
    ''' </summary>
    Public Function Winkel()

        On Error GoTo errorhandler


        Dim PL As ZWCAD.ZcadLine = Common.AcDoc.ModelSpace.AddLine(P1, P2)
        Winkel = PL.Angle
        PL.Delete()
        Exit Function


errorhandler:
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, Err.Description & " - Winkel")
        Err.Clear()
        Exit Function
    End Function
#End Region


    Private Sub CBAnsicht_CheckedChanged(sender As Object, e As EventArgs) Handles CBAnsicht.CheckedChanged

    End Sub
    Private Sub CBSchnitt_CheckedChanged(sender As Object, e As EventArgs) Handles CBSchnitt.CheckedChanged


        Call Start()

    End Sub
    Private Sub CBVerdeckt_CheckedChanged(sender As Object, e As EventArgs) Handles CBVerdeckt.CheckedChanged
        If CBVerdeckt.Checked = True Then
            DrillSec = True
            DsA = 1
        Else
            DrillSec = False
            DsA = 0
        End If
        Call Start()
    End Sub
    Private Sub CBBemassung_CheckedChanged(sender As Object, e As EventArgs) Handles CBBemassung.CheckedChanged
        If CBBemassung.Checked = True Then

            Bem = True
            BemA = 0
        Else
            Bem = False
            BemA = 1
        End If
    End Sub
    Private Sub CBMLinie_CheckedChanged(sender As Object, e As EventArgs) Handles CBMLinie.CheckedChanged
        If CBMLinie.Checked = True Then
            ML = True
            MlA = 1
        Else
            ML = False
            MlA = 0
        End If

        Call Start()

    End Sub
    Private Sub CBGewinde_CheckedChanged(sender As Object, e As EventArgs) Handles CBGewinde.CheckedChanged
    End Sub
    Private Sub CBSenkloch_CheckedChanged(sender As Object, e As EventArgs) Handles CBSenkloch.CheckedChanged
    End Sub
    Private Sub CBSackloch_CheckedChanged(sender As Object, e As EventArgs) Handles CBSackloch.CheckedChanged
    End Sub
    ''' <summary>
    ''' Slant length of the drill-tip flank. Example: DM = 10 and W1 = 30° (0.5236 rad) give CHyp =
    ''' 5 / 0.866 ≈ 5.77.
    ''' </summary>
    Private Sub BerechnungSackloch()

        'cos(w1)=DM/2*cosw1   :    w1=Angle Bohrungsspitze
        CHyp = DM / 2 / Cos(W1)
        '**********************
    End Sub
    ''' <summary>
    ''' Slant length of the countersink flank. Example: DM2 = 20, DM = 10 and W2 = 45° give CHypSenk
    ''' = 5 / 0.707 ≈ 7.07.
    ''' </summary>
    Private Sub berechnungSenkloch()

        CHypSenk = (DM2 - DM) / 2 / Cos(W2)
        '**********************

    End Sub
    ''' <summary>
    ''' Depth of the drill tip from its radius and W1. Example: DM = 10 and W1 = 30° give 5 * 0.577
    ''' ≈ 2.89.
    ''' </summary>
    Public Function BerechungLängeTotal()
        Dim totalLength As Double = DM / 2 * Tan(W1)
        Return totalLength
    End Function
    ''' <summary>
    ''' Depth of the countersink from the radius difference and W2. Example: DM2 = 20, DM = 10 and
    ''' W2 = 45° give 5 * 1 = 5.
    ''' </summary>
    Public Function BerechnungLängeSenk()
        Dim LengthSenk As Double = (DM2 / 2 - DM / 2) * Tan(W2)
        Return LengthSenk
    End Function
    Public Function BerechnungLängeSenkGewinde()
        Return GSe
    End Function
    Private Sub Kernloch()

    End Sub
    Private Sub Senkbohrung(P1d() As Double, P2d() As Double, P3d() As Double, P4d() As Double, DrawHole As ZWCAD.ZcadBlock, Layer As LayerTyp)
        'S1 abgeschrägte Fläche der Senkung
        Dim P_G As ZWCAD.ZcadLine = Nothing
        Dim ptx(2) As Double
        Dim pty(2) As Double
        Dim plg As ZWCAD.ZcadPolyline
        Dim Dummys(2) As Object
        Dim DummyE(2) As Object
        Dim DummyG(2) As Object
        Dim DummySe(2) As Object
        Dim DummyW(2) As Object
        Dim l2S1(5) As Double
        Dim L2S2(5) As Double
        Dim L1S1(5) As Double
        Dim L1S2(5) As Double
        Dim SeL3(5) As Double
        Dim SeL4(5) As Double

        Dim GL1(5) As Double
        Dim GL2(5) As Double

        Dim num As Integer
        Dim i As Integer
        Dim poly1 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim poly2 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim poly3 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim poly4 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim poly6 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}

        Dim PG1 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim PG2 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim PG3 As ZWCAD.ZcadPolyline() = New ZWCAD.ZcadPolyline(0) {}
        Dim P10(2) As Double
        Dim P11(2) As Double
        Dim Winkel1 As Double
        Winkel1 = 0

        ' Sa is refreshed from the checkbox here. Winkel1 takes the GSe value only when both a
        ' thread and a blind hole are chosen.
        If CBSackloch.Checked = True Then
            Sa = True
            If GW = True And Sa = True Then
                Winkel1 = BerechnungLängeSenkGewinde()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Clears the remembered dimensions and enters edit mode before the user selects. Draw stays
    ''' disabled while selecting, so it cannot run in the middle of an edit. Any exception
    ''' re-enables Draw and leaves edit mode.
    ''' </summary>
    Private Sub BtnEdit_Click(sender As Object, e As EventArgs) Handles BtnEdit.Click



        Try

            dimtemp = Nothing
            dimtemp2 = Nothing
            dimtemp3 = Nothing
            dimtemp4 = Nothing
            dimtemp5 = Nothing

            Call ACADINIT()
            myDoc.SetVariable("PICKSTYLE", 1)

            InBearbeitung = True

            BtnDraw.Enabled = False
            Call FinishEditing()
            Dim bodim As String = ""
            Call BoreEdit(bodim)
            BtnDraw.Enabled = True
            BtnEdit.Enabled = False


        Catch ex As Exception
            BtnDraw.Enabled = True
            InBearbeitung = False
        End Try
    End Sub
    Sub FinishEditing()

    End Sub

    ''' <summary>
    ''' bodim2 is passed by value, so the settings string read here does not reach the caller's
    ''' variable.
    ''' </summary>
    Private Sub BoreEdit(bodim2 As String)
        'bearbeite/überschreibt Eigenschaften einer bestehenden Bohrung
        'mittels einer übergebenden Bohrung
        Dim num, i As Integer
        Dim oBl As Object
        Dim current_insertion_point As Object
        Dim NewInsertionPoint As Object
        Dim AttributesBl As Object
        Dim BL_Objenum As Object
        Dim attblkname As Object
        Dim SorAo As Integer
        Dim Bohr As ZWCAD.ZcadBlockReference
        Dim Bl As Object
        Dim found As Boolean = False
        Dim insertionPoint As Object = Nothing
        Dim Attributes As Object = Nothing
        Dim TEXTSTRING As String
        Dim Bohr2 As ZWCAD.ZcadEntity = Nothing
        Dim attValue As Object
        Dim attValue2 As Object

        If Einteilung = 0 Then
        End If

        Dim SelSet2 As ZWCAD.ZcadSelectionSet
        Dim entityObjectId As Object = Nothing
        Dim Bloc As Object = Nothing
        Dim found2 As Boolean = False

        Do
            ACADINIT()


            ' Deletes any earlier "Loch" selection set, because adding one under an existing name
            ' fails. Setting i to num ends the scan after the match.
            num = myDoc.SelectionSets.Count
            If myDoc.SelectionSets.Count > 0 Then
                For i = 0 To num - 1
                    If myDoc.SelectionSets.Item(i).Name = "Loch" Then
                        myDoc.SelectionSets.Item("Loch").Delete()
                        i = num
                    End If
                Next
            End If

            SelSet2 = myDoc.SelectionSets.Add("Loch")
            SelSet2.SelectOnScreen()
            SelSet2.Highlight(True)

            ' An empty selection cancels edit mode, so the next Draw creates a new hole instead of
            ' deleting ObjTemp.
            If SelSet2.Count < 1 Then
                InBearbeitung = False
                Exit Sub
            End If
            If SelSet2.Count < 1 Then
                Common.AcDoc.SelectionSets.Item("Loch").Delete()
            Else
                Exit Do
            End If
        Loop

        num = 0
        Err.Clear()
        ' Rotated dimensions among the selection fill dimtemp to dimtemp5 in order; any beyond the
        ' fifth are counted but not kept.
        For i = 0 To SelSet2.Count - 1

            entityObjectId = SelSet2.Item(i)
            If entityObjectId.ObjectName.ToString = "AcDbRotatedDimension" Then
                If num = 0 Then
                    dimtemp = entityObjectId
                ElseIf num = 1 Then
                    dimtemp2 = entityObjectId
                ElseIf num = 2 Then
                    dimtemp3 = entityObjectId
                ElseIf num = 3 Then
                    dimtemp4 = entityObjectId
                ElseIf num = 4 Then
                    dimtemp5 = entityObjectId
                End If

                num += 1
            End If

            ' Entities without attributes, such as dimensions, throw at GetAttributes. That
            ' exception is swallowed, so they are skipped without a message.
            Try
                AttributesBl = entityObjectId.GetAttributes

                Bohr = entityObjectId
                current_insertion_point = Bohr.insertionpoint


                Dim br As ZWCAD.ZcadBlockReference = Nothing
                If Bohr.ObjectName = "AcDbBlockReference" Then
                    br = Bohr
                    Dim tempname As String
                    tempname = br.EffectiveName
                    ' Only blocks whose effective name starts with "BO" are searched. A name
                    ' shorter than two characters throws and is skipped by the same Catch.
                    If tempname.Substring(0, 2) = "BO" Then


                        Dim Blocks As ZWCAD.ZcadBlock = myDoc.Blocks.Item(tempname)
                        For Each obj As ZWCAD.ZcadEntity In Blocks
                            If obj.ObjectName = "AcDbBlockReference" Then

                                Dim br2 As ZWCAD.ZcadBlockReference = obj
                                ' The settings live in a nested block whose name contains
                                ' "telvovan_def"; its attribute at index 6 holds the ";"-separated
                                ' string read by BlLoop.
                                If br2.Name.Contains("telvovan_def") Then

                                    If br2.HasAttributes Then
                                        Attributes = br2.GetAttributes
                                        bodim2 = Attributes(6).textstring
                                        Try
                                            BlLoop(bodim2)
                                        Catch exLoop As Exception
                                            MsgBox(exLoop.Message, MsgBoxStyle.SystemModal, Nothing)
                                            InBearbeitung = False
                                            ObjTemp = Nothing
                                            Exit Sub
                                        End Try
                                        ' Success keeps the selected outer block in ObjTemp and
                                        ' its insertion point in Ptemp; Button1_Click later
                                        ' deletes that block and redraws at Ptemp.
                                        found = True
                                        ObjTemp = entityObjectId
                                        Ptemp = current_insertion_point

                                    End If

                                End If
                            End If
                        Next

                    End If
                End If
                ' Checked after every entity, so each attributed block processed before a hole is
                ' found shows this message.
                If Not found Then
                    MsgBox(txFailObject, MsgBoxStyle.SystemModal, Nothing)
                End If
            Catch ex As Exception
            End Try
        Next
        ' With no hole found, edit mode ends, so Button1_Click will not try to delete ObjTemp.
        If Not found Then InBearbeitung = False

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Parses the ";"-separated settings string field by field. Mid is 1-based and IndexOf 0-based,
    ''' so Mid(s, 1, idx) is the text before the separator and Mid(s, idx + 2) the rest after it.
    ''' Example: "12;30;…" gives "12", then continues from "30". A field that is not numeric keeps
    ''' its default of 0. A missing separator makes IndexOf return -1, and Mid then throws; the
    ''' caller has to handle that.
    ''' </summary>
    Private Sub BlLoop(bodim As String)
        Dim Wert As Double = 0
        Dim strLength As Double = 0
        Dim IsItNummeric As Boolean
        Dim Seat As Double = 0
        Dim SLength As Double = 0
        Dim BLayer As Double = 0
        Dim CurrLayer As ZWCAD.ZcadLayer
        Dim LayerName As String = ""
        Dim Ansicht As Integer
        Dim Mlinie As Integer
        Dim Gewinde As Integer
        Dim Sackl As Integer
        Dim SenkBohr As Integer
        Dim Senktiefe As Integer
        Dim Gew As Double = 0
        Dim SLayer As Double = 0
        Dim Bemass As Integer
        Dim Ht As String
        Dim Ht2 As String

        Dim Mark As String = ""


        Ht = ""
        Ht = Mid(bodim, 1, bodim.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Wert = Convert.ToDouble(Ht)
        End If
        Ht2 = Mid(bodim, bodim.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            strLength = Convert.ToDouble(Ht)
        End If
        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Seat = Convert.ToDouble(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            SLength = Convert.ToDouble(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            BLayer = Convert.ToDouble(Ht)
        End If
        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            SLayer = Convert.ToDouble(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        ' Field order after the first six numeric values: centre line, blind hole, countersink,
        ' hidden lines, dimensioning, thread value, thread flag, view. The text after the last ";"
        ' is the layer name.
        If IsItNummeric = True Then
            Mlinie = Convert.ToInt16(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Sackl = Convert.ToInt16(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            SenkBohr = Convert.ToInt16(Ht)
        End If
        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Senktiefe = Convert.ToInt16(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Bemass = Convert.ToInt16(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Gew = Convert.ToDouble(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Gewinde = Convert.ToInt16(Ht)
        End If

        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Mid(Ht2, 1, Ht2.IndexOf(";"))
        IsItNummeric = IsNumeric(Ht)
        If IsItNummeric = True Then
            Ansicht = Convert.ToInt16(Ht)
        End If
        Ht2 = Mid(Ht2, Ht2.IndexOf(";") + 2)
        Ht = Ht2
        IsItNummeric = IsNumeric(Ht)

        ' The trailing field is used as a layer name only when it is not numeric.
        If IsItNummeric = False Then
            LayerName = Ht.ToString
        End If

        ' Setting Checked to a different value raises the checkbox's CheckedChanged event. That
        ' handler also updates the paired Integer flag and, for CBMLinie, CBVerdeckt and
        ' CBSchnitt, calls Start.
        If Mlinie = 1 Then
            ML = True
            CBMLinie.Checked = True
        Else
            ML = False
            CBMLinie.Checked = False

        End If
        If Sackl = 1 Then
            Sa = True
            CBSackloch.Checked = True
        Else
            Sa = False
            CBSackloch.Checked = False

        End If
        If SenkBohr = 1 Then
            Se = True
            CBSenkloch.Checked = True
        Else
            Se = False
            CBSenkloch.Checked = False
        End If
        If Senktiefe = 1 Then
            DrillSec = True
            CBVerdeckt.Checked = True
        Else
            DrillSec = False
            CBVerdeckt.Checked = False
        End If
        ' Only GwA and the checkbox are set here; GW follows on the next Button1_Click, which
        ' reads CBGewinde.
        If Gewinde = 1 Then
            GwA = 1
            CBGewinde.Checked = True
        Else
            GwA = 0
            CBGewinde.Checked = False
        End If
        ' The stored dimensioning flag is inverted: 1 leaves CBBemassung unchecked, any other
        ' value checks it.
        If Bemass = 1 Then
            CBBemassung.Checked = False
        Else
            CBBemassung.Checked = True
        End If
        If Ansicht = 1 Then
            CBAnsicht.Checked = True
        Else
            CBAnsicht.Checked = False
        End If

        CurrLayer = Nothing
        ' Makes the stored layer active, so the redrawn hole is placed on the same layer as the
        ' original.
        CurrLayer = myDoc.Layers.Item(LayerName.ToString)
        myDoc.ActiveLayer = CurrLayer
        'DrillSec hinzugefügt damit verdeckte Linen gezeichnet werden können, klar, logisch
    End Sub

End Class
