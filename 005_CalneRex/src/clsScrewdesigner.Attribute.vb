Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ' The drawing routines (clsScrewdesigner.Metrisch, .Blechschraub*,
    ' .Senkmetrisch, .Bohr*, _Zuweisen) call Attribute_Zuweisen(Scdef, block definition),
    ' .Scheibe/.ScheibeHV Attribute_Zuweisen_Sh(SHdef, ...) and
    ' .MutterZeich Attribute_Zuweisen_Sm(NTdef, ...) on the block definition before its reference is
    ' inserted, so every reference gets the part's data as attributes. SCEdit
    ' (clsScrewdesigner_Event) reads them back: the tag "Nr" gives the part's slot (0 screw, 1-4
    ' washers, 5-6 nuts; it is position 9, which Scheibe and Mutter_zeich rewrite when they insert a
    ' block defined before) and the positions 0 (block name, ending in "_" & Nummer), 3 (size),
    ' 5 (material), 6 (surface), 8 (type text), 10-13 (first and second clamping point), 14
    ' (overhang) and 15 (state of Check1). The attributes are invisible and sit at the block's
    ' base point.

    Private Const AttHeight As Double = 2.5

    ''' <summary>
    ''' Writes the screw's data into the block definition Block (a ZcadBlock).
    ''' </summary>
    Private Sub Attribute_Zuweisen(ByVal Def As Scdef, ByVal Block As Object)
        Dim pA() As Double = P1
        Dim pB() As Double = P2
        ' The structure's own clamping points win when a caller has set them.
        If Not Def.sP1 Is Nothing Then pA = Def.sP1
        If Not Def.sP2 Is Nothing Then pB = Def.sP2

        Dim Values(,) As String = { _
            {"NAME", "Name", CStr(Block.Name)}, _
            {"TAB", "Tabelle", Def.sTab}, _
            {"BN", "Bestellnummer", Def.sBN}, _
            {"D", "Nenndurchmesser", Def.sD}, _
            {"L", "Länge", CStr(Def.sL)}, _
            {"MAT", "Material", Def.sMat}, _
            {"OBERFL", "Oberfläche", Def.sOberf}, _
            {"DIN", "Norm", Def.sDIN}, _
            {"TXT", "Bezeichnung", Def.sTxt}, _
            {"Nr", "Nr", CStr(Def.SNR)}, _
            {"XB", "Klemmpunkt 1 X", CStr(pA(0))}, _
            {"YB", "Klemmpunkt 1 Y", CStr(pA(1))}, _
            {"XH", "Klemmpunkt 2 X", CStr(pB(0))}, _
            {"YH", "Klemmpunkt 2 Y", CStr(pB(1))}, _
            {"UEBERST", "Überstand", CStr(Def.sü)}, _
            {"PRUEF", "Prüfung", CStr(CShort(Check1.CheckState))}}
        AddScrewAttributes(Block, Values)
    End Sub

    ''' <summary>
    ''' Writes a washer's data into the block definition Block. The positions read by SCEdit are
    ''' the same as for the screw; the washer thickness takes the length's place.
    ''' </summary>
    Private Sub Attribute_Zuweisen_Sh(ByVal Def As SHdef, ByVal Block As Object)
        Dim Values(,) As String = { _
            {"NAME", "Name", CStr(Block.Name)}, _
            {"TAB", "Tabelle", Def.sTab}, _
            {"BN", "Bestellnummer", Def.sBN}, _
            {"D", "Nenndurchmesser", Def.sD}, _
            {"S", "Dicke", CStr(Def.sS)}, _
            {"MAT", "Material", Def.sMat}, _
            {"OBERFL", "Oberfläche", Def.sOberf}, _
            {"DIN", "Norm", Def.sDIN}, _
            {"TXT", "Bezeichnung", Def.sTxt}, _
            {"Nr", "Nr", CStr(Def.SNR)}}
        AddScrewAttributes(Block, Values)
    End Sub

    ''' <summary>
    ''' Writes a nut's data into the block definition Block. For nuts the caller keeps the type
    ''' text (Text_M_1/Text_M_2) in sName and the block name in sTxt, so sName goes to position 8,
    ''' where SCEdit reads the type text back.
    ''' </summary>
    Private Sub Attribute_Zuweisen_Sm(ByVal Def As NTdef, ByVal Block As Object)
        Dim Values(,) As String = { _
            {"NAME", "Name", CStr(Block.Name)}, _
            {"TAB", "Tabelle", Def.sTab}, _
            {"BN", "Bestellnummer", Def.sBN}, _
            {"D", "Nenndurchmesser", Def.sD}, _
            {"S", "Höhe", CStr(Def.sS)}, _
            {"MAT", "Material", Def.sMat}, _
            {"OBERFL", "Oberfläche", Def.sOberf}, _
            {"DIN", "Norm", Def.sDIN}, _
            {"TXT", "Bezeichnung", Def.sName}, _
            {"Nr", "Nr", CStr(Def.SNR)}}
        AddScrewAttributes(Block, Values)
    End Sub

    ''' <summary>
    ''' Adds one invisible attribute per row (tag, prompt, value) to the block definition, in row
    ''' order, at the block's base point.
    ''' </summary>
    Private Sub AddScrewAttributes(ByVal Block As Object, ByVal Values(,) As String)
        Dim Blk As ZWCAD.ZcadBlock = CType(Block, ZWCAD.ZcadBlock)
        Dim Origin() As Double = CType(Blk.Origin, Double())
        For i As Integer = 0 To Values.GetUpperBound(0)
            Dim Value As String = Values(i, 2)
            If Value Is Nothing Then Value = ""
            Dim Att As ZWCAD.ZcadAttribute = Blk.AddAttribute(AttHeight, ZWCAD.ZcAttributeMode.zcAttributeModeInvisible, _
                                                              Values(i, 1), Origin, Values(i, 0), Value)
            Att.Layer = "0"
        Next
    End Sub

    ''' <summary>
    ''' Right triangle with hypotenuse a at the angle alpha (degrees) to the X axis: the two legs
    ''' go to Pt3 (x = a·cos alpha, y = a·sin alpha) and are handed back in Pt as well. SCEdit then
    ''' turns Pt3 by whole quarter turns onto the drawing. Example: a = 10, alpha = 30 gives
    ''' (8.66, 5). Returns False when a or alpha is not a number.
    ''' </summary>
    Private Function Dreieck(ByRef Pt As Object, ByVal a As Double, ByVal alpha As Double) As Boolean
        If Double.IsNaN(a) Or Double.IsNaN(alpha) Then Return False
        Dim Rad As Double = alpha * Math.PI / 180
        Pt3(0) = a * Math.Cos(Rad)
        Pt3(1) = a * Math.Sin(Rad)
        Pt3(2) = 0.0
        Dim P(2) As Double
        P(0) = Pt3(0)
        P(1) = Pt3(1)
        P(2) = Pt3(2)
        Pt = P
        Return True
    End Function

End Class
