' Places a row of drill-hole blocks between two picked points in a ZWCAD drawing through COM
' automation. ACADINIT binds myApp and myDoc, and the other methods need both. Nimm_Obj stores the
' start point, end point, angle and length in shared fields and then opens the dialog. Loch reads
' the dialog's text boxes, inserts a label block, an end marker and the hole blocks, and groups
' them. The entities Loch inserts are collected in objEnts, so one error path can delete them and
' retry once.
Imports System.Math
Imports ZWCAD
Imports ZwSoft.ZwCAD.DatabaseServices
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports CalneRex.Win32
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Windows

Partial Public Class frmLO1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Collects the two defining points from the user and then shows this form modally, so Loch
    ''' later works on ErsterPunkt, endPunkt, radWin and TLang set here.
    ''' </summary>
    Private Sub Nimm_Obj()

        On Error GoTo FEHLER_Abbruch

        Dim Punktz As Object
        Dim sset As ZWCAD.ZcadSelectionSet
        Dim Ent As ZWCAD.ZcadEntity
        Dim myObj As ZWCAD.ZcadLine
        Dim eLayer As String, ebez As String, objLayer As ZWCAD.ZcadLayer
        Dim Punkt_w(2) As Double

        PT = myDoc.Utility.GetPoint(, txFirstPoint)
        ErsterPunkt(0) = PT(0)
        ErsterPunkt(1) = PT(1)
        ErsterPunkt(2) = PT(2)

        ' Entities under the first point decide the active layer: each one whose layer starts with
        ' a listed two-letter prefix makes that layer active, so the last match in the set wins
        ' and nothing changes if none matches.
        sset = myDoc.SelectionSets.Add("ss1")
        sset.SelectAtPoint(PT)

        For Each Ent In sset
            eLayer = Ent.Layer
            objLayer = myDoc.Layers.Item(eLayer)
            ebez = Mid(eLayer, 1, 2)
            If ebez = "ST" Or ebez = "AL" Or ebez = "GM" Or ebez = "GL" _
            Or ebez = "WA" Or ebez = "WO" Or ebez = "PL" Or ebez = "CN" Or ebez = "VI" Then
                myDoc.ActiveLayer = objLayer
            End If
        Next
        sset.Delete()

        ' GetPoint's base point is taken in UCS, so the world point is translated before it is
        ' used to rubber-band the second pick.
        Punktz = myDoc.Utility.TranslateCoordinates(PT, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
        PT2 = myDoc.Utility.GetPoint(Punktz, txSecondPoint)

        radWin = myDoc.Utility.AngleFromXAxis(PT, PT2)

        endPunkt(0) = PT2(0)
        endPunkt(1) = PT2(1)
        endPunkt(2) = PT2(2)

        ' A hidden temporary line is drawn only to read its Length into TLang, then removed again.
        myObj = myDoc.ModelSpace.AddLine(PT, PT2)
        myObj.Visible = False
        TLang = myObj.Length
        myObj.Delete()
        ShowDialog()
        Exit Sub

FEHLER_Abbruch:
        ' This error number closes the form quietly, while any other error is shown and the form
        ' stays.
        If Err.Number = -2147352567 Then
            Close()
        Else
            MsgBox(Err.Number & " " & Err.Description, vbCritical, MsgTitel)
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Attaches to an already running ZWCAD+ instance and takes its active document; a hidden
    ''' instance is rejected with a message.
    ''' </summary>
    Public Sub ACADINIT()

        On Error GoTo FEHLER_AcadMissing 'Automation error: AutoCAD nicht gestartet

        myApp = GetObject(, "ZWCAD+.Application")

        If myApp.Visible = False Then
            MsgBox(txAutoCADErr, MsgBoxStyle.SystemModal, txTitle)
            Me.Close()
        End If

        myDoc = myApp.ActiveDocument

        Exit Sub
        'Wenn cad nicht gestartet

FEHLER_AcadMissing:
        If Err.Number = 429 Then
            MsgBox(txAutoCADErr, vbSystemModal, txTitle)
        Else
            MsgBox(Err.Number & " " & Err.Description, vbCritical, MsgTitel)
            Err.Clear()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds the hole row from the dialog values; the start point, end point and angle must
    ''' already be set by Nimm_Obj.
    ''' </summary>
    Public Sub Loch()

        On Error GoTo FEHLER
        Dim myPT As ZWCAD.ZcadBlockReference, c, Eigens(), myobj
        Dim myLine As ZWCAD.ZcadLine, nBlock As ZWCAD.ZcadBlock, p_B() As Double,
            pEnd() As Double, Bohrloch As Object, IIX As Object
        Dim currLayer_alt, newLayer As ZWCAD.ZcadLayer
        Dim i As Integer, newPoint As ZWCAD.ZcadPoint, BohrName As String
        Dim Punkt_w() As Double, pLinesB() As Double, pLineeB() As Double
        Dim Versuch As Integer, Aufgebaut As Boolean

        'Wechsel Layer
        Dim myLayer As LayerTyp

        currLayer_alt = myDoc.ActiveLayer

        'Index für Objektgruppe
        Dim IIX2 As Object
        ' USERS3 can force a layer prefix for the whole drawing, and USERi1 is a running counter
        ' that is raised before use, so a retry keeps the same index.
        IIX2 = myDoc.GetVariable("USERS3")

        IIX = myDoc.GetVariable("USERi1")
        myDoc.SetVariable("USERi1", IIX + 1)

        ' With USERS3 "OFF" or empty the prefix comes from the active layer, for example "ST_WALL"
        ' gives "ST_EDGE" and "ST_CENT", while a "DI" layer is used unchanged for both.
        Select Case IIX2
            Case "OFF", ""
                currLayer_alt = myDoc.ActiveLayer
                myLayer.currLayer = currLayer_alt.Name
                If Mid(currLayer_alt.Name, 1, 2) = "DI" Then
                    myLayer.contLayer = currLayer_alt.Name
                    myLayer.centLayer = currLayer_alt.Name
                Else
                    myLayer.contLayer = Mid(currLayer_alt.Name, 1, 2) + "_EDGE"
                    myLayer.centLayer = Mid(currLayer_alt.Name, 1, 2) + "_CENT"
                End If
            Case Else
                myLayer.contLayer = CStr(IIX2) + "_EDGE"
                myLayer.centLayer = CStr(IIX2) + "_CENT"
        End Select

' The retry from the error handler resumes here, so the text boxes are read again and objEnts is
' reset below.
Nochmal_Knopf:

        BL_NAME = My.Application.Info.DirectoryPath & "\zp.dwg"

        Teiler = CShort(Text4.Text)
        ' Text6 holds the diameter, so DurchM is the radius, for example 12 gives 6.
        DurchM = CDbl(Text6.Text) / 2
        Abstand = CDbl(Text1.Text)

        Abstand1 = CInt(Text2.Text)

        ' winkel1 leaves its results in PTw1 and PTw2, which are added below as Y and X offsets.
        Call winkel1(PT, PT2, Abstand1, Abstand)

        ReDim objEnts(0)
        'Group Name und Erstellen
        objGrp = myDoc.Groups.Add("LR" & IIX & "_" & Strings.Format(Now, "yyMMddHHmmss"))
        ' Marks that the group exists, so the error handler knows it has something to delete.
        Aufgebaut = True

        Punkt1(0) = ErsterPunkt(0) + PTw2
        Punkt1(1) = ErsterPunkt(1) + PTw1
        Punkt1(2) = ErsterPunkt(2)

        'Einfügen von ZP
        myPT = myDoc.ModelSpace.InsertBlock(ErsterPunkt, "telvovan_def2.dwg", 1, 1, 1, 0)

        'Attribut zuweisen
        Eigens = myPT.GetAttributes()
        ' PRF receives the hole caption, MAT the edge-layer name and NAME the group name, so the
        ' label shows which group it belongs to.
        For i = LBound(Eigens) To UBound(Eigens)

            Select Case Eigens(i).TagString
                Case "PRF"
                    Eigens(i).TextString = txBorhole + " Ø " & Val(Text6.Text) & " mm"
                Case "MAT"
                    Eigens(i).TextString = myLayer.contLayer
                Case "NAME"
                    Eigens(i).TextString = objGrp.Name
            End Select

        Next i
        objEnts(UBound(objEnts)) = myPT

        'Kreis in Blockdef telvovan_def

        If Not (CheckLayer("TELVOVAN_DEF", myDoc, False)) Then
            ' Layer TELVOVAN_DEF is created in colour 43 only if CheckLayer reports it missing.
            newLayer = myDoc.Layers.Add("TELVOVAN_DEF")
            newLayer.color = 43
        End If

        myPT.Layer = "TELVOVAN_DEF"

        myPT.Layer = "TELVOVAN_DEF"

        ' A point entity marks the picked end point on the same layer and joins the group.
        newPoint = myDoc.ModelSpace.AddPoint(endPunkt)
        newPoint.Layer = "TELVOVAN_DEF"

        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = newPoint

        'Passenden Block Name wählen
        BohrName = txBorhole + " Ø " & Val(Text6.Text) & " mm"
        Dim IIDX As Short = 0
        ' Hole blocks are shared by diameter: the block name is the same caption as PRF, so an
        ' existing definition is reused.
        For Each Bohrloch In myDoc.Blocks
            If Bohrloch.name = BohrName Then
                IIDX = 1
            End If
        Next

        'Blockdef, wenn neu machen - Ansicht bleibt gleich

        ReDim p_B(2), Punkt_w(2), pEnd(2), pLinesB(2), pLineeB(2)

        ' A new definition is a circle of radius DurchM with two cross lines reaching 1.4 times
        ' the radius each way; radius 6 gives lines from -8.4 to 8.4. Layer 0 lets each reference
        ' take the layer it is inserted on.
        If IIDX = 0 Then
            p_B(0) = 0
            p_B(1) = 0
            p_B(2) = 0
            nBlock = myDoc.Blocks.Add(p_B, (BohrName))
            Dim myCircle As ZWCAD.ZcadCircle

            myCircle = nBlock.AddCircle(p_B, DurchM)
            ''Layer auf 0
            myCircle.Layer = "0"

            Punkt_w(0) = -1.4 * DurchM
            Punkt_w(1) = 0
            Punkt_w(2) = 0
            pEnd(0) = 1.4 * DurchM
            pEnd(1) = 0
            pEnd(2) = 0

            pLinesB(0) = 0
            pLinesB(1) = -1.4 * DurchM
            pLinesB(2) = 0
            pLineeB(0) = 0
            pLineeB(1) = 1.4 * DurchM
            pLineeB(2) = 0

            myLine = nBlock.AddLine(Punkt_w, pEnd)
            ''Layer auf 0
            myLine.Layer = "0"
            myLine.Linetype = "STRICHPUNKT2"
            myLine.LinetypeScale = 0.5

            myLine = nBlock.AddLine(pLinesB, pLineeB)
            ''Layer auf 0
            myLine.Layer = "0"
            myLine.Linetype = "STRICHPUNKT2"
            myLine.LinetypeScale = 0.5

        End If


        '---Einfügen der Bohrlöcher

        myobj = myDoc.ModelSpace.InsertBlock(Punkt1, BohrName, 1, 1, 1, radWin)

        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = myobj

        ' From here each hole is placed at a further multiple of T_Mass from Punkt1: T_Mass,
        ' 2×T_Mass and so on.
        Call winkel1(PT, PT2, T_Mass, 0)

        Punkt(0) = Punkt1(0) + PTw2
        Punkt(1) = Punkt1(1) + PTw1
        Punkt(2) = Punkt1(2)

        '--Zuweisung X/Y Master-Pkt, Abstand==Entfernung Punkt1 u. Punkt
        Dim X As Object
        ' With Teiler 3 the loop adds holes at T_Mass, 2, 3 times T_Mass, four holes in all;
        ' Teiler 0 leaves only the first one.
        X = T_Mass
        '--Berechnung Abstand (X) zum restlichen Objekt u.Einfügerotation, --Einfügen aller restl. Objekte
        For c = 1 To Teiler Step 1
            'Zuweisung Restobjekte
            myobj = myDoc.ModelSpace.InsertBlock(Punkt, BohrName, 1, 1, 1, radWin)

            'Zuweisung Group
            ReDim Preserve objEnts(UBound(objEnts) + 1)
            objEnts(UBound(objEnts)) = myobj

            'Berechnung X
            X = X + T_Mass

            'Berechnung winkel zu Folgeobjekt
            Call winkel1(PT, PT2, X, 0)

            'Berechnung Punkt Weiteres Objekt
            Punkt(0) = (Punkt1(0) + PTw2)
            Punkt(1) = (Punkt1(1) + PTw1)
            Punkt(2) = Punkt1(2)

        Next c

        ' Only the unchecked branch appends objEnts to the group here; the checked branch hands
        ' over to Bemassung.
        If Check1.CheckState = CheckState.Checked Then

            Call Bemassung()

        Else

            'Append Modelspace entities to Group
            objGrp.AppendItems(objEnts)

        End If

        Me.Close()

        Exit Sub

FEHLER:

        ' This error code removes what this run created and is answered once by setting both layer
        ' names to the current layer and rerunning everything from Nochmal_Knopf; any other error
        ' is only shown, and the dialog stays open.
        If Err.Number = -2145386476 Then
            ' Cleanup deletes every collected entity, the group and a hole block defined in this
            ' run; nBlock stays Nothing when an existing definition was reused.
            If Aufgebaut Then
                For i = 0 To UBound(objEnts)
                    If Not IsNothing(objEnts(i)) Then objEnts(i).Delete()
                Next i
                objGrp.Delete()
                Aufgebaut = False
            End If
            If Not IsNothing(nBlock) Then
                nBlock.Delete()
                nBlock = Nothing
            End If
            ' Versuch allows a single retry, and a second occurrence of the same error falls
            ' through to the message.
            If Versuch = 0 Then
                Versuch = 1
                myLayer.contLayer = currLayer_alt.Name
                myLayer.centLayer = currLayer_alt.Name
                Err.Clear()
                Resume Nochmal_Knopf
            End If
        End If

        MsgBox(Err.Number & " " & Err.Description, vbCritical, MsgTitel)
        Err.Clear()

    End Sub

End Class
