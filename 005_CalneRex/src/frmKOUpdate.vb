''' <summary>
''' Updates elevation marks ("Koten", MBA_KO / MBP_KU). Only shown by its commands. As in
''' the object explorer, a block with an attribute tagged "KOTE" is a "Kote".
''' Every such block in model space (or in the
''' selection) gets the level of its insertion point written into that attribute: reference
''' level + (Y - reference Y) x unit factor, with the given decimals, a "+" or "-" in front and
''' "±" for the reference level itself, e.g. reference Y 0 and level 0, factor 0.001: a mark at
''' Y = 2800 reads "+2.800".
''' </summary>
Public Class frmKOUpdate

    Dim txTitle As String = "CALDATEC - Koten aktualisieren"
    Dim txUpdated As String = "Koten aktualisiert"
    Dim txInvalidInput As String = "Bitte gültige Zahlen eingeben"
    Dim txRefPoint As String = "Punkt auf der Referenzhöhe: "
    Dim txAcadNotLoaded As String = "ZWCAD ist nicht geladen"

    Private myDoc As ZWCAD.ZcadDocument

    Private Function AcInit() As Boolean
        Try
            Dim App As ZWCAD.ZcadApplication = GetObject(, "ZWCAD+.Application")
            myDoc = App.ActiveDocument
            Return Not myDoc Is Nothing
        Catch ex As Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txTitle)
            Return False
        End Try
    End Function

    Private Shared Function ReadNumber(ByVal Box As TextBox, ByRef Value As Double) As Boolean
        Dim s As String = Box.Text.Trim.Replace(",", ".")
        Return Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Value)
    End Function

    ''' <summary>
    ''' Text of a level, e.g. 2.8 with 3 decimals "+2.800", -0.15 "-0.150", 0 "±0.000".
    ''' </summary>
    Public Shared Function LevelText(ByVal Level As Double, ByVal Decimals As Integer) As String
        Dim Rounded As Double = Math.Round(Level, Decimals)
        Dim Digits As String = Math.Abs(Rounded).ToString("F" & Decimals.ToString, System.Globalization.CultureInfo.InvariantCulture)
        If Rounded = 0 Then Return "±" & Digits
        If Rounded > 0 Then Return "+" & Digits
        Return "-" & Digits
    End Function

    ''' <summary>
    ''' The Y of a picked point becomes the reference Y.
    ''' </summary>
    Private Sub ButtonPickRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPickRef.Click
        If Not AcInit() Then Exit Sub
        Try
            Me.Hide()
            AcadActivate()
            Dim Pt As Object = myDoc.Utility.GetPoint(, txRefPoint)
            If Not Pt Is Nothing Then TextBoxRefY.Text = CDbl(Pt(1)).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUpdate.Click
        Dim RefY, RefLevel, Factor, Dec As Double
        Dim Valid As Boolean = ReadNumber(TextBoxRefY, RefY) And ReadNumber(TextBoxRefLevel, RefLevel) And _
                               ReadNumber(TextBoxFactor, Factor) And ReadNumber(TextBoxDecimals, Dec)
        If Not Valid OrElse Dec < 0 Or Dec > 8 Or Dec <> Math.Floor(Dec) Then
            MsgBox(txInvalidInput, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, txTitle)
            Exit Sub
        End If
        If Not AcInit() Then Exit Sub

        Dim Marks As New List(Of ZWCAD.ZcadBlockReference)
        If RadioButtonSelection.Checked Then
            Dim SSet As ZWCAD.ZcadSelectionSet = Nothing
            Try
                Me.Hide()
                AcadActivate()
                For i As Integer = myDoc.SelectionSets.Count - 1 To 0 Step -1
                    If myDoc.SelectionSets.Item(i).Name = "KOUpdate" Then myDoc.SelectionSets.Item(i).Delete()
                Next
                SSet = myDoc.SelectionSets.Add("KOUpdate")
                SSet.SelectOnScreen()
                For i As Integer = 0 To SSet.Count - 1
                    Dim Ent As ZWCAD.ZcadEntity = SSet.Item(i)
                    If Ent.ObjectName = "AcDbBlockReference" Then Marks.Add(CType(Ent, ZWCAD.ZcadBlockReference))
                Next
            Catch ex As Exception
            Finally
                If Not SSet Is Nothing Then
                    Try
                        SSet.Delete()
                    Catch ex As Exception
                    End Try
                End If
                Me.Show()
            End Try
        Else
            For Each Ent As ZWCAD.ZcadEntity In myDoc.ModelSpace
                If Ent.ObjectName = "AcDbBlockReference" Then Marks.Add(CType(Ent, ZWCAD.ZcadBlockReference))
            Next
        End If

        LabelResult.Text = UpdateMarks(Marks, RefY, RefLevel, Factor, CInt(Dec)).ToString & " " & txUpdated
        myDoc.Regen(ZWCAD.ZcRegenType.zcActiveViewport)
    End Sub

    ''' <summary>
    ''' Writes the level into the KOTE attribute of every mark; returns how many were written.
    ''' </summary>
    Public Shared Function UpdateMarks(ByVal Marks As IEnumerable(Of ZWCAD.ZcadBlockReference), ByVal RefY As Double, ByVal RefLevel As Double, _
                                       ByVal Factor As Double, ByVal Decimals As Integer) As Integer
        Dim Count As Integer = 0
        For Each Mark As ZWCAD.ZcadBlockReference In Marks
            If Not Mark.HasAttributes Then Continue For
            Dim Ip As Object = Mark.InsertionPoint
            Dim Level As Double = RefLevel + (CDbl(Ip(1)) - RefY) * Factor
            Dim Atts As Object = Mark.GetAttributes
            For i As Integer = 0 To Atts.Length - 1
                If CStr(Atts(i).TagString) = "KOTE" Then
                    Atts(i).TextString = LevelText(Level, Decimals)
                    Count += 1
                End If
            Next
            Mark.Update()
        Next
        Return Count
    End Function

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
