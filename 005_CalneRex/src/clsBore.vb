''' <summary>
''' Bore tool of the profile designer (function "Bore"):
''' clsProfileDesigner (Load, HoleProfile) creates it and use Start (show the preview), CreateBlock (define the
''' hole block and hand its name on through SendBlockname to clsBoreOptions.Execute, which places
''' it along P1-P2), GetAttrifromBlock (take over the settings of a hole block that
''' clsBoreOptions picked) and LoadBmp (preview picture); clsBoreOptions reads the settings from
''' attribute 7 of a block whose name starts with "BO". The settings string has the layout that
''' clsWelding.BlLoop reads: diameter; depth; countersink diameter; countersink depth; tip angle;
''' countersink angle; centre line; blind hole; countersink; hidden; no dimension; thread
''' diameter; thread; view; layer (flags 1/0). The preview pictures are 006's A_01..D_06: the
''' letter follows centre line and hidden lines (A centre line, B centre line and hidden, C
''' neither, D hidden), the number the kind (01 view, 02 view countersunk, 03 section, 04 blind
''' hole, 05 countersunk, 06 countersunk blind hole), as clsWelding.Start1 picks its GA..GD
''' pictures. The hole is drawn at the block's base point: in view as circles (countersink and
''' thread), in section with the axis pointing down from the surface.
''' </summary>
Public Class clsBore

    Public myApp As ZWCAD.ZcadApplication
    Public myDoc As ZWCAD.ZcadDocument
    ''' <summary>
    ''' 1 while clsBoreOptions drives the tool (GetAttrifromBlock, CreateBlock).
    ''' </summary>
    Public Einteilung As Integer = 0
    Public BlkName As String = ""

    Public Event LoadBmp(ByVal PreBmp As System.Drawing.Bitmap)
    Public Event SendBlockname(ByVal Blkname As String)

    Private Structure LayerSet
        Dim Edge As String
        Dim Cent As String
        Dim Thread As String
    End Structure

    'Language
    Dim txTitle As String = "CALDATEC - Bohrung"
    Dim txBore As String = "Bohrung"
    Dim txInsertPoint As String = "Einfügepunkt der Bohrung: "
    Dim txInvalidInput As String = "Bitte gültige Masse eingeben (Zahlen grösser 0)"
    Dim txCsTooSmall As String = "Der Senkdurchmesser muss grösser als der Bohrdurchmesser sein"
    Dim txAcadNotLoaded As String = "ZWCAD ist nicht geladen"
    Dim txView As String = "Ansicht"
    Dim txSection As String = "Schnitt"

#Region "Settings"
    Private Shared Function Num(ByVal Box As TextBox) As Double
        Dim Value As Double = 0
        Dim s As String = Box.Text.Trim.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) _
                                        .Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If Double.TryParse(s, Value) Then Return Value
        Return 0
    End Function

    Private Shared Function Flag(ByVal Value As Boolean) As String
        Return If(Value, "1", "0")
    End Function

    Private Shared Function Txt(ByVal Value As Double) As String
        Return Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The current settings in the layout of the class note.
    ''' </summary>
    Public Function Settings() As String
        Return Txt(Num(TextBoxDiameter)) & ";" & Txt(Num(TextBoxDepth)) & ";" & Txt(Num(TextBoxCsDiameter)) & ";" & _
               Txt(CountersinkDepth()) & ";" & Txt(Num(TextBoxTipAngle)) & ";" & Txt(Num(TextBoxCsAngle)) & ";" & _
               Flag(CBMLinie.Checked) & ";" & Flag(CBSackloch.Checked) & ";" & Flag(CBSenkloch.Checked) & ";" & _
               Flag(CBVerdeckt.Checked) & ";" & Flag(Not CBBemassung.Checked) & ";" & Txt(Num(TextBoxThread)) & ";" & _
               Flag(CBGewinde.Checked) & ";" & Flag(RBAnsicht.Checked) & ";" & CurrentLayerName()
    End Function

    ''' <summary>
    ''' Depth of the countersink cone from its diameter and angle, e.g. Ø18 on Ø9 at 90° gives 4.5.
    ''' </summary>
    Private Function CountersinkDepth() As Double
        Dim d As Double = Num(TextBoxDiameter), d2 As Double = Num(TextBoxCsDiameter), w As Double = Num(TextBoxCsAngle)
        If d2 <= d Or w <= 0 Or w >= 180 Then Return 0
        Return (d2 - d) / 2 / Math.Tan(w / 2 * Math.PI / 180)
    End Function

    ''' <summary>
    ''' Takes over the settings of a hole block (the layout of the class note); fields that are
    ''' not numbers are left as they are, a missing layer is not set.
    ''' </summary>
    Public Sub GetAttrifromBlock(ByVal bodim As Object)
        Einteilung = 1
        Try
            Dim f() As String = CStr(bodim).Split(";"c)
            If f.Length < 14 Then Exit Sub
            SetNum(TextBoxDiameter, f(0))
            SetNum(TextBoxDepth, f(1))
            SetNum(TextBoxCsDiameter, f(2))
            SetNum(TextBoxTipAngle, f(4))
            SetNum(TextBoxCsAngle, f(5))
            CBMLinie.Checked = f(6).Trim = "1"
            CBSackloch.Checked = f(7).Trim = "1"
            CBSenkloch.Checked = f(8).Trim = "1"
            CBVerdeckt.Checked = f(9).Trim = "1"
            CBBemassung.Checked = f(10).Trim <> "1"
            SetNum(TextBoxThread, f(11))
            CBGewinde.Checked = f(12).Trim = "1"
            RBAnsicht.Checked = f(13).Trim = "1"
            RBSchnitt.Checked = Not RBAnsicht.Checked
            If f.Length > 14 AndAlso f(14).Trim <> "" AndAlso Not IsNumeric(f(14)) Then SetCurrentLayerName(f(14).Trim)
            Start()
        Finally
            Einteilung = 0
        End Try
    End Sub

    Private Shared Sub SetNum(ByVal Box As TextBox, ByVal Value As String)
        Dim d As Double
        If Double.TryParse(Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then
            Box.Text = d.ToString
        End If
    End Sub

    Private Function CheckInput() As Boolean
        If Num(TextBoxDiameter) <= 0 Or (RBSchnitt.Checked And Num(TextBoxDepth) <= 0) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        If CBSenkloch.Checked And Num(TextBoxCsDiameter) <= Num(TextBoxDiameter) Then
            MsgBox(txCsTooSmall, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Preview"
    ''' <summary>
    ''' Shows the picture of the current settings (see the class note).
    ''' </summary>
    Public Sub Start()
        Dim Letter As String
        If CBMLinie.Checked Then
            Letter = If(CBVerdeckt.Checked, "B", "A")
        Else
            Letter = If(CBVerdeckt.Checked, "D", "C")
        End If
        Dim Number As String
        If RBAnsicht.Checked Then
            Number = If(CBSenkloch.Checked, "02", "01")
        ElseIf CBSenkloch.Checked Then
            Number = If(CBSackloch.Checked, "06", "05")
        Else
            Number = If(CBSackloch.Checked, "04", "03")
        End If
        Dim Bmp As System.Drawing.Bitmap = CType(My.Resources.Resources.ResourceManager.GetObject(Letter & "_" & Number, My.Resources.Resources.Culture), System.Drawing.Bitmap)
        RaiseEvent LoadBmp(Bmp)
    End Sub

    Private Sub Options_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles CBMLinie.CheckedChanged, CBVerdeckt.CheckedChanged, _
        CBSenkloch.CheckedChanged, CBSackloch.CheckedChanged, RBAnsicht.CheckedChanged, CBGewinde.CheckedChanged
        TextBoxCsDiameter.Enabled = CBSenkloch.Checked
        TextBoxCsAngle.Enabled = CBSenkloch.Checked
        TextBoxTipAngle.Enabled = CBSackloch.Checked
        TextBoxThread.Enabled = CBGewinde.Checked
        If Einteilung = 0 Then Start()
    End Sub
#End Region

#Region "Drawing"
    Private Function AcInit() As Boolean
        Try
            myApp = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
            myDoc = myApp.ActiveDocument
            Return Not myDoc Is Nothing
        Catch ex As Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End Try
    End Function

    Private Function CurrentLayerName() As String
        Try
            If myDoc Is Nothing Then AcInit()
            Return myDoc.ActiveLayer.Name
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub SetCurrentLayerName(ByVal Name As String)
        Try
            If myDoc Is Nothing Then AcInit()
            myDoc.ActiveLayer = myDoc.Layers.Item(Name)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Layers as clsWelding.LochSchnitt chooses them: with USERS3 "OFF" or empty the first two
    ''' characters of the current layer plus _EDGE (_HIDD for hidden lines), _CENT and _HATCH
    ''' (thread); a current layer starting with "DI" is used for everything; any other USERS3 is
    ''' itself the prefix. A layer that is neither in the drawing nor in the layer standard is
    ''' replaced by the current layer.
    ''' </summary>
    Private Function Layers() As LayerSet
        Dim L As LayerSet
        Dim Cur As String = CurrentLayerName()
        Dim Prefix As String = CStr(myDoc.GetVariable("USERS3"))
        If Prefix = "OFF" Or Prefix = "" Then
            If Mid(Cur, 1, 2) = "DI" Then
                L.Edge = Cur : L.Cent = Cur : L.Thread = Cur
                Return L
            End If
            Prefix = Mid(Cur, 1, 2)
        End If
        L.Edge = Prefix & If(CBVerdeckt.Checked, "_HIDD", "_EDGE")
        L.Cent = Prefix & "_CENT"
        L.Thread = Prefix & "_HATCH"
        If Not CheckLayer(L.Edge, myDoc, False) Then L.Edge = Cur
        If Not CheckLayer(L.Cent, myDoc, False) Then L.Cent = Cur
        If Not CheckLayer(L.Thread, myDoc, False) Then L.Thread = Cur
        Return L
    End Function

    Private Shared Function P(ByVal X As Double, ByVal Y As Double) As Double()
        Return New Double() {X, Y, 0.0}
    End Function

    Private Shared Sub OnLayer(ByVal Ent As Object, ByVal Layer As String)
        If Layer <> "" Then Ent.Layer = Layer
    End Sub

    ''' <summary>
    ''' Defines the hole block of the current settings and hands its name on (SendBlockname).
    ''' </summary>
    Public Sub CreateBlock()
        Einteilung = 1
        Try
            If AcInit() AndAlso CheckInput() Then
                BlkName = DefineBlock()
                RaiseEvent SendBlockname(BlkName)
            End If
        Finally
            Einteilung = 0
        End Try
    End Sub

    ''' <summary>
    ''' Block "BO&lt;USERI1&gt;_&lt;time&gt;" with the hole at its base point and the invisible
    ''' attributes PRF, NAME, MAT, DM, TIEFE, TYP and, as the seventh, BODIM with the settings.
    ''' </summary>
    Private Function DefineBlock() As String
        Dim d As Double = Num(TextBoxDiameter), Depth As Double = Num(TextBoxDepth)
        Dim d2 As Double = Num(TextBoxCsDiameter), dg As Double = Num(TextBoxThread)
        Dim Tip As Double = Num(TextBoxTipAngle)
        Dim L As LayerSet = Layers()

        Dim Counter As Object = myDoc.GetVariable("USERI1")
        myDoc.SetVariable("USERI1", Counter + 1)
        Dim Name As String = "BO" & Counter & "_" & Format(Now, "yyMMddHHmmss")
        Dim Blk As ZWCAD.ZcadBlock = myDoc.Blocks.Add(P(0, 0), Name)
        Dim r As Double = d / 2
        Dim Ext As Double = Math.Max(2, r / 2)

        If RBAnsicht.Checked Then
            OnLayer(Blk.AddCircle(P(0, 0), r), L.Edge)
            If CBSenkloch.Checked Then OnLayer(Blk.AddCircle(P(0, 0), d2 / 2), L.Edge)
            ' A thread in view: three quarters of the nominal circle on the thread layer.
            If CBGewinde.Checked And dg > d Then OnLayer(Blk.AddArc(P(0, 0), dg / 2, 0, 1.5 * Math.PI), L.Thread)
            If CBMLinie.Checked Then
                Dim R0 As Double = Math.Max(r, Math.Max(If(CBSenkloch.Checked, d2 / 2, 0), If(CBGewinde.Checked, dg / 2, 0))) + Ext
                OnLayer(Blk.AddLine(P(-R0, 0), P(R0, 0)), L.Cent)
                OnLayer(Blk.AddLine(P(0, -R0), P(0, R0)), L.Cent)
            End If
        Else
            ' Section: surface at y = 0, the hole going down to -Depth.
            Dim yTop As Double = 0
            If CBSenkloch.Checked Then
                yTop = -CountersinkDepth()
                OnLayer(Blk.AddLine(P(-d2 / 2, 0), P(-r, yTop)), L.Edge)
                OnLayer(Blk.AddLine(P(d2 / 2, 0), P(r, yTop)), L.Edge)
                OnLayer(Blk.AddLine(P(-d2 / 2, 0), P(d2 / 2, 0)), L.Edge)
            End If
            OnLayer(Blk.AddLine(P(-r, yTop), P(-r, -Depth)), L.Edge)
            OnLayer(Blk.AddLine(P(r, yTop), P(r, -Depth)), L.Edge)
            Dim yEnd As Double = -Depth
            If CBSackloch.Checked And Tip > 0 And Tip < 180 Then
                ' Drill tip: cone with the tip angle below the hole.
                yEnd = -Depth - r / Math.Tan(Tip / 2 * Math.PI / 180)
                OnLayer(Blk.AddLine(P(-r, -Depth), P(0, yEnd)), L.Edge)
                OnLayer(Blk.AddLine(P(r, -Depth), P(0, yEnd)), L.Edge)
            End If
            If CBGewinde.Checked And dg > d Then
                OnLayer(Blk.AddLine(P(-dg / 2, yTop), P(-dg / 2, -Depth)), L.Thread)
                OnLayer(Blk.AddLine(P(dg / 2, yTop), P(dg / 2, -Depth)), L.Thread)
            End If
            If CBMLinie.Checked Then OnLayer(Blk.AddLine(P(0, Ext), P(0, yEnd - Ext)), L.Cent)
        End If

        Dim Values(,) As String = { _
            {"PRF", "Profilname", txBore & " Ø" & Txt(d) & If(RBSchnitt.Checked, " x " & Txt(Depth), "")}, _
            {"NAME", "Name", Name}, _
            {"MAT", "Material", L.Edge}, _
            {"DM", "Durchmesser", Txt(d)}, _
            {"TIEFE", "Tiefe", Txt(Depth)}, _
            {"TYP", "Typ", If(RBAnsicht.Checked, txView, txSection)}, _
            {"BODIM", "Einstellungen", Settings()}}
        For i As Integer = 0 To Values.GetUpperBound(0)
            Dim Att As ZWCAD.ZcadAttribute = Blk.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, Values(i, 1), P(0, 0), Values(i, 0), Values(i, 2))
            Att.Layer = "0"
        Next
        Return Name
    End Function

    ''' <summary>
    ''' Draws one hole at a picked point, dimensioned when "Bemassung" is ticked.
    ''' </summary>
    Private Sub BtnDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDraw.Click
        If Not AcInit() OrElse Not CheckInput() Then Exit Sub
        Dim Ip As Object = Nothing
        Try
            AcadActivate()
            Ip = myDoc.Utility.GetPoint(, txInsertPoint)
        Catch ex As Exception
            Exit Sub
        End Try
        If Ip Is Nothing Then Exit Sub
        BlkName = DefineBlock()
        Dim Ref As ZWCAD.ZcadBlockReference = myDoc.ModelSpace.InsertBlock(Ip, BlkName, 1, 1, 1, 0)
        Ref.Update()
        If CBBemassung.Checked Then
            Dim r As Double = Num(TextBoxDiameter) / 2
            Dim h As Double = 10 * DimFactor()
            Dim x As Double = CDbl(Ip(0)), y As Double = CDbl(Ip(1)), z As Double = CDbl(Ip(2))
            Dim yDim As Double = If(RBAnsicht.Checked, y - r - h, y + h)
            Dim Dimension As Object = myDoc.ModelSpace.AddDimRotated(New Double() {x - r, y, z}, New Double() {x + r, y, z}, New Double() {x, yDim, z}, 0.0)
            If CheckLayer("DIM_Auto_ISO-N", myDoc, False) Then Dimension.Layer = "DIM_Auto_ISO-N"
        End If
    End Sub

    ''' <summary>
    ''' Distance factor of the dimensions, as clsWelding.Bemassung takes it.
    ''' </summary>
    Private Function DimFactor() As Double
        Try
            If CStr(myDoc.GetVariable("ACADVER")) > "19.0" Then
                Dim s As Double = CDbl(myDoc.GetVariable("CANNOSCALEVALUE"))
                If s > 0 Then Return 1.0 / s
            Else
                Dim s As Double = CDbl(myDoc.GetVariable("DIMSCALE"))
                If s > 0 Then Return s
            End If
        Catch ex As Exception
        End Try
        Return 1.0
    End Function
#End Region

End Class
