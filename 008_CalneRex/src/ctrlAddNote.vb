' A user control for entering a note: a title, a rich text body with formatting buttons, start and
' end times, dates and user names. ResetForm clears the fields, sets the dates to today and fills
' both user boxes with the current Windows user name. While the user types in a time box,
' separators are turned into colons. When the box loses focus, ":00" is added if there is no
' colon, IsTime checks the text, and leaving the end time writes the hours between start and end
' to TextBoxTotalTime. Option Strict Off lets strings be assigned to DateTime and Object be
' assigned to Font.
Option Strict Off

Public Class ctrlAddNote

    Public Event NoteTypeChanged()
    Public Event NoteTitleLeaved()

    ' <summary>
    ' Check if Button Escape is pressed 
    ' </summary>
    Public BtnEscapePressed As Boolean = False
    ' <summary>
    ' Check if Button OK pressed 
    ' </summary>
    Public BtnOKPressed As Boolean = False

    ' error text
    Private txNoValidTime As String = "No valid Time"
    Private txMustDecimal As String = "Value must be numeric"

    Private Sub ctrlAddNote_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub ResetForm()
        ' Yellow marks an empty title. TextBoxTitle_TextChanged turns it white once text is typed.
        TextBoxTitle.BackColor = System.Drawing.Color.Yellow
        TextBoxTitle.Text = ""
        RichTextBox1.Text = ""
        TextBox1.Text = ""
        TextBoxIndex.Text = ""
        TextBoxStartTime.Text = ""
        TextBoxEndTime.Text = ""
        ComboBoxNoteType.Text = ""
        TextBoxType.Text = ""
        DateTimePickerDate.Text = Format(Today(), "dd.MM.yyyy").ToString
        'Date of last change()
        DateTimePickerChange.Text = Format(Today(), "dd.MM.yyyy").ToString
        ' The change date and deadline start unchecked, while the entry date stays today.
        DateTimePickerChange.Checked = False
        'Deadline
        DateTimePickerDeadline.Text = Format(Today(), "dd.MM.yyyy").ToString
        DateTimePickerDeadline.Checked = False
        TextBoxDateUser.Text = System.Environment.UserName
        TextBoxChangeUser.Text = System.Environment.UserName
        TextBoxTotalTime.Text = ""
        ComboBoxContactAdr.Text = ""
    End Sub

    Private Sub ToolStripButtonBold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonBold.Click
        ' SelectionFont is Nothing when the selection spans several fonts, so there is no single
        ' font to restyle.
        If RichTextBox1.SelectionFont Is Nothing Then Exit Sub
        ' The new font has exactly the Bold style, so other style flags on the selection are
        ' replaced, and clicking again does not remove bold.
        Dim BoldFont As New Font(RichTextBox1.SelectionFont, FontStyle.Bold)
        RichTextBox1.SelectionFont() = BoldFont
    End Sub

    Private Sub ToolStripButtonItalic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonItalic.Click
        If RichTextBox1.SelectionFont Is Nothing Then Exit Sub
        Dim ItalicFont As New Font(RichTextBox1.SelectionFont, FontStyle.Italic)
        RichTextBox1.SelectionFont() = ItalicFont
    End Sub

    Private Sub ToolStripButtonLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonLeft.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Left
    End Sub

    Private Sub ToolStripButtonCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonCenter.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub ToolStripButtonRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonRight.Click
        RichTextBox1.SelectionAlignment = HorizontalAlignment.Right

    End Sub

    Private Sub ToolStripButtonFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonFont.Click
        If RichTextBox1.SelectionFont Is Nothing Then Exit Sub
        Dim currentStyle As FontStyle = RichTextBox1.SelectionFont.Style
        ' The font is copied with its current style and given to GetFont as the dialog's starting
        ' value.
        Dim xfnt As New Font(RichTextBox1.SelectionFont, currentStyle)
        RichTextBox1.SelectionFont = GetFont(xfnt)
    End Sub

    ''' <summary>
    ''' Shows a FontDialog preset to xFont and returns the chosen font on OK, otherwise xFont
    ''' unchanged. Using disposes the dialog after either Return.
    ''' </summary>
    Private Function GetFont(ByVal xFont As Object) As Font
        Dim sFontName As String = ""
        Dim sFontSize As Single = 0
        Using xFontDialog As New FontDialog
        xFontDialog.FontMustExist = True
        xFontDialog.ShowEffects = True
        xFontDialog.ShowColor = True
        xFontDialog.Font = xFont

        If xFontDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return xFontDialog.Font
        Else
            Return xFont
        End If
        End Using
    End Function

    ''' <summary>
    ''' Returns False and shows a message only when the text is non-empty, sorts above "0" as a
    ''' string, and does not parse as a time. For example, "25:00" starts with a digit, but today's
    ''' date plus "25:00" fails IsDate, so it is rejected. An empty string returns True.
    ''' </summary>
    Public Function IsTime(ByVal sTime As String) As Boolean
        ' check datatype
        Dim b_IsTime As Boolean = False
        If Not BtnEscapePressed Then
            ' Text must begin with a digit; otherwise b_IsTime stays False.
            If Mid(Trim(sTime), 1, 1) Like "#" Then
                b_IsTime = IsDate(Format(Today, "dd.MM.yyyy") & " " & sTime)
            End If
        Else
            b_IsTime = True
        End If
        If Not b_IsTime And sTime <> "" And sTime > "0" Then
            MsgBox(txNoValidTime, MsgBoxStyle.SystemModal)
        Else
            b_IsTime = True
        End If
        Return b_IsTime
    End Function

    ''' <summary>
    ''' Turns each of . , ' - _ and space into a colon, so "8.30" becomes "8:30". On an exception it
    ''' returns "".
    ''' </summary>
    Private Function ValidateTime(ByVal txTime As String) As String
        Try
            txTime = Replace(txTime, ".", ":")
            txTime = Replace(txTime, ",", ":")
            txTime = Replace(txTime, "'", ":")
            txTime = Replace(txTime, "-", ":")
            txTime = Replace(txTime, "_", ":")
            txTime = Replace(txTime, " ", ":")
            Return txTime
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Sub TextBoxStartTime_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxStartTime.TextChanged
        ' check input
        Dim txTemp As String = TextBoxStartTime.Text
        Dim txTime As String = ValidateTime(TextBoxStartTime.Text)
        ' Setting Text raises this handler again. On that pass ValidateTime finds nothing left to
        ' replace.
        TextBoxStartTime.Text = txTime

        If txTemp <> txTime Then
            ' Setting Text moves the caret to the start, so it is put back at the end, but only
            ' when a character was replaced.
            TextBoxStartTime.SelectionStart = TextBoxStartTime.Text.Length
        End If
    End Sub

    Public Sub TextBoxStartTime_Leaved() Handles TextBoxStartTime.LostFocus
        ' A bare hour such as "8" becomes "8:00" before it is validated.
        If TextBoxStartTime.Text.IndexOf(":") = -1 And TextBoxStartTime.Text <> "" Then
            TextBoxStartTime.Text = TextBoxStartTime.Text & ":00"
        End If
        If Not IsTime(TextBoxStartTime.Text) Then
            ' Focus returns to an invalid time so the user must correct it before moving on.
            TextBoxStartTime.Focus()
            TextBoxStartTime.SelectionStart = TextBoxStartTime.Text.Length
        End If

    End Sub

    Private Sub TextBoxEndTime_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxEndTime.TextChanged
        ' check input
        Dim txTemp As String = TextBoxEndTime.Text
        Dim txTime As String = ValidateTime(TextBoxEndTime.Text)
        TextBoxEndTime.Text = txTime

        If txTemp <> txTime Then
            TextBoxEndTime.SelectionStart = TextBoxEndTime.Text.Length
        End If
    End Sub

    Public Sub TextBoxEndTime_Leaved() Handles TextBoxEndTime.LostFocus
        If TextBoxEndTime.Text.IndexOf(":") = -1 And TextBoxEndTime.Text <> "" Then
            TextBoxEndTime.Text = TextBoxEndTime.Text & ":00"
        End If
        If Not IsTime(TextBoxEndTime.Text) Then
            TextBoxEndTime.Focus()
            TextBoxEndTime.SelectionStart = TextBoxEndTime.Text.Length
        Else
            ' Both times are placed on today's date and subtracted. For example, 8:00 to 16:30
            ' gives 8.50. An end before the start gives a negative value. If either text fails to
            ' convert, the exception is swallowed and TextBoxTotalTime keeps its old value.
            If TextBoxStartTime.Text <> "" Then
                Try
                    Dim startTime As DateTime
                    Dim endTime As DateTime
                    startTime = Format(Today(), "dd.MM.yyyy") & " " & TextBoxStartTime.Text
                    endTime = Format(Today(), "dd.MM.yyyy") & " " & TextBoxEndTime.Text
                    Dim result As TimeSpan = endTime - startTime
                    TextBoxTotalTime.Text = Format(result.TotalHours, "0.00").ToString

                Catch ex As Exception
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' The total can also be typed in by hand. Non-numeric text gets a warning, but focus is not
    ''' forced back.
    ''' </summary>
    Private Sub TextBoxTotalTime_Leaved() Handles TextBoxTotalTime.LostFocus
        ' check if is numeric
        If Not IsNumeric(TextBoxTotalTime.Text) Then
            If TextBoxTotalTime.Text <> "" Then
                MsgBox(txMustDecimal, MsgBoxStyle.SystemModal)
            End If
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxNoteType.SelectedIndexChanged
        RaiseEvent NoteTypeChanged()
    End Sub

    Private Sub TextTitleLeaved() Handles TextBoxTitle.Leave
        RaiseEvent NoteTitleLeaved()
    End Sub

    ''' <summary>
    ''' NoteTitleLeaved is raised on every non-empty edit, not only when the box is left. Clearing
    ''' the title does not turn it yellow again.
    ''' </summary>
    Private Sub TextBoxTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTitle.TextChanged

        If TextBoxTitle.Text <> "" Then
            TextBoxTitle.BackColor = System.Drawing.Color.White
            RaiseEvent NoteTitleLeaved()
        End If

    End Sub

    ''' <summary>
    ''' A click makes a non-empty index editable. An empty index keeps its current ReadOnly state.
    ''' </summary>
    Private Sub TextBoxIndex_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBoxIndex.MouseClick

        If TextBoxIndex.Text <> "" Then
            TextBoxIndex.ReadOnly = False
            TextBoxIndex.Focus()
            TextBoxIndex.Select()
        End If
    End Sub
End Class
