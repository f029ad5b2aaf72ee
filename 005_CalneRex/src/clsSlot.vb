''' <summary>
''' Slot tool of the profile designer (function "Slot"), like clsBore:
''' clsProfileDesigner (Load, HoleProfile) uses Start (preview), CreateBlock (define the slot block and hand its
''' name on through SendBlockname to clsBoreOptions.Execute, which places it along P1-P2),
''' GetAttrifromBlock (settings of a slot block picked by clsBoreOptions, which reads them from
''' attribute 7 of a block whose name starts with "SL") and LoadBmp. The settings string is: width;
''' length; depth; centre line; hidden; no dimension; view; layer (flags 1/0). The preview pictures
''' are 006's SA_01..SD_03: the letter follows centre line and hidden lines as for the bore (A
''' centre line, B centre line and hidden, C neither, D hidden), 01 is the view, 03 the section.
''' The slot lies along X at the block's base point: in view the rounded outline of overall
''' length and width, in section the width cut down to the depth.
''' </summary>
Public Class clsSlot

    Public myApp As ZWCAD.ZcadApplication
    Public myDoc As ZWCAD.ZcadDocument
    ''' <summary>
    ''' 1 while clsBoreOptions drives the tool (GetAttrifromBlock, CreateBlock).
    ''' </summary>
    Public Einteilung As Integer = 0
    Public BlkName As String = ""

    Public Event LoadBmp(ByVal PreBmp As System.Drawing.Bitmap)
    Public Event SendBlockname(ByVal Blkname As String)

    'Language
    Dim txTitle As String = "CALDATEC - Langloch"
    Dim txSlot As String = "Langloch"
    Dim txInsertPoint As String = "Einfügepunkt des Langlochs: "
    Dim txInvalidInput As String = "Bitte gültige Masse eingeben (Zahlen grösser 0)"
    Dim txTooShort As String = "Die Länge darf nicht kleiner als die Breite sein"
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
        Return Txt(Num(TextBoxWidth)) & ";" & Txt(Num(TextBoxLength)) & ";" & Txt(Num(TextBoxDepth)) & ";" & _
               Flag(CBMLinie.Checked) & ";" & Flag(CBVerdeckt.Checked) & ";" & Flag(Not CBBemassung.Checked) & ";" & _
               Flag(RBAnsicht.Checked) & ";" & CurrentLayerName()
    End Function

    ''' <summary>
    ''' Takes over the settings of a slot block (the layout of the class note); fields that are
    ''' not numbers are left as they are, a missing layer is not set.
    ''' </summary>
    Public Sub GetAttrifromBlock(ByVal bodim As Object)
        Einteilung = 1
        Try
            Dim f() As String = CStr(bodim).Split(";"c)
            If f.Length < 7 Then Exit Sub
            SetNum(TextBoxWidth, f(0))
            SetNum(TextBoxLength, f(1))
            SetNum(TextBoxDepth, f(2))
            CBMLinie.Checked = f(3).Trim = "1"
            CBVerdeckt.Checked = f(4).Trim = "1"
            CBBemassung.Checked = f(5).Trim <> "1"
            RBAnsicht.Checked = f(6).Trim = "1"
            RBSchnitt.Checked = Not RBAnsicht.Checked
            If f.Length > 7 AndAlso f(7).Trim <> "" AndAlso Not IsNumeric(f(7)) Then SetCurrentLayerName(f(7).Trim)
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
        If Num(TextBoxWidth) <= 0 Or Num(TextBoxLength) <= 0 Or (RBSchnitt.Checked And Num(TextBoxDepth) <= 0) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End If
        If Num(TextBoxLength) < Num(TextBoxWidth) Then
            MsgBox(txTooShort, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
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
        Dim Number As String = If(RBAnsicht.Checked, "01", "03")
        Dim Bmp As System.Drawing.Bitmap = CType(My.Resources.Resources.ResourceManager.GetObject("S" & Letter & "_" & Number, My.Resources.Resources.Culture), System.Drawing.Bitmap)
        RaiseEvent LoadBmp(Bmp)
    End Sub

    Private Sub Options_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles CBMLinie.CheckedChanged, CBVerdeckt.CheckedChanged, RBAnsicht.CheckedChanged
        TextBoxDepth.Enabled = RBSchnitt.Checked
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
    ''' Edge (or hidden) and centre layer, chosen as for the bore (clsWelding.LochSchnitt).
    ''' </summary>
    Private Sub GetLayers(ByRef Edge As String, ByRef Cent As String)
        Dim Cur As String = CurrentLayerName()
        Dim Prefix As String = CStr(myDoc.GetVariable("USERS3"))
        If Prefix = "OFF" Or Prefix = "" Then
            If Mid(Cur, 1, 2) = "DI" Then
                Edge = Cur : Cent = Cur
                Exit Sub
            End If
            Prefix = Mid(Cur, 1, 2)
        End If
        Edge = Prefix & If(CBVerdeckt.Checked, "_HIDD", "_EDGE")
        Cent = Prefix & "_CENT"
        If Not CheckLayer(Edge, myDoc, False) Then Edge = Cur
        If Not CheckLayer(Cent, myDoc, False) Then Cent = Cur
    End Sub

    Private Shared Function P(ByVal X As Double, ByVal Y As Double) As Double()
        Return New Double() {X, Y, 0.0}
    End Function

    Private Shared Sub OnLayer(ByVal Ent As Object, ByVal Layer As String)
        If Layer <> "" Then Ent.Layer = Layer
    End Sub

    ''' <summary>
    ''' Defines the slot block of the current settings and hands its name on (SendBlockname).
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
    ''' Block "SL&lt;USERI1&gt;_&lt;time&gt;" with the slot at its base point and the invisible
    ''' attributes PRF, NAME, MAT, B, L, TYP and, as the seventh, SLDIM with the settings.
    ''' </summary>
    Private Function DefineBlock() As String
        Dim w As Double = Num(TextBoxWidth), Len As Double = Num(TextBoxLength), Depth As Double = Num(TextBoxDepth)
        Dim Edge As String = "", Cent As String = ""
        GetLayers(Edge, Cent)

        Dim Counter As Object = myDoc.GetVariable("USERI1")
        myDoc.SetVariable("USERI1", Counter + 1)
        Dim Name As String = "SL" & Counter & "_" & Format(Now, "yyMMddHHmmss")
        Dim Blk As ZWCAD.ZcadBlock = myDoc.Blocks.Add(P(0, 0), Name)
        Dim r As Double = w / 2
        Dim c As Double = (Len - w) / 2
        Dim Ext As Double = Math.Max(2, r / 2)

        If RBAnsicht.Checked Then
            ' Two straight sides and the two half circles around the end centres.
            OnLayer(Blk.AddLine(P(-c, r), P(c, r)), Edge)
            OnLayer(Blk.AddLine(P(-c, -r), P(c, -r)), Edge)
            OnLayer(Blk.AddArc(P(c, 0), r, 1.5 * Math.PI, 0.5 * Math.PI), Edge)
            OnLayer(Blk.AddArc(P(-c, 0), r, 0.5 * Math.PI, 1.5 * Math.PI), Edge)
            If CBMLinie.Checked Then
                OnLayer(Blk.AddLine(P(-c - r - Ext, 0), P(c + r + Ext, 0)), Cent)
                OnLayer(Blk.AddLine(P(-c, -r - Ext), P(-c, r + Ext)), Cent)
                If c > 0 Then OnLayer(Blk.AddLine(P(c, -r - Ext), P(c, r + Ext)), Cent)
            End If
        Else
            ' Section across the slot: surface at y = 0, down to -Depth.
            OnLayer(Blk.AddLine(P(-r, 0), P(-r, -Depth)), Edge)
            OnLayer(Blk.AddLine(P(r, 0), P(r, -Depth)), Edge)
            If CBMLinie.Checked Then OnLayer(Blk.AddLine(P(0, Ext), P(0, -Depth - Ext)), Cent)
        End If

        Dim Values(,) As String = { _
            {"PRF", "Profilname", txSlot & " " & Txt(w) & " x " & Txt(Len)}, _
            {"NAME", "Name", Name}, _
            {"MAT", "Material", Edge}, _
            {"B", "Breite", Txt(w)}, _
            {"L", "Länge", Txt(Len)}, _
            {"TYP", "Typ", If(RBAnsicht.Checked, txView, txSection)}, _
            {"SLDIM", "Einstellungen", Settings()}}
        For i As Integer = 0 To Values.GetUpperBound(0)
            Dim Att As ZWCAD.ZcadAttribute = Blk.AddAttribute(2.5, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, Values(i, 1), P(0, 0), Values(i, 0), Values(i, 2))
            Att.Layer = "0"
        Next
        Return Name
    End Function

    ''' <summary>
    ''' Draws one slot at a picked point, its length dimensioned when "Bemassung" is ticked.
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
            ' The overall length in view, the width in section.
            Dim Half As Double = If(RBAnsicht.Checked, Num(TextBoxLength), Num(TextBoxWidth)) / 2
            Dim Gap As Double = Num(TextBoxWidth) / 2 + 10 * DimFactor()
            Dim x As Double = CDbl(Ip(0)), y As Double = CDbl(Ip(1)), z As Double = CDbl(Ip(2))
            Dim yDim As Double = If(RBAnsicht.Checked, y - Gap, y + 10 * DimFactor())
            Dim Dimension As Object = myDoc.ModelSpace.AddDimRotated(New Double() {x - Half, y, z}, New Double() {x + Half, y, z}, New Double() {x, yDim, z}, 0.0)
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
