' Shows a modal progress dialog for layout processing and keeps it in step with public fields that
' other code keeps updating. LoadStatusForm copies the fields into a new frmReport, starts a
' one-second Timer1 and then blocks in ShowDialog. On each tick the timer either stops, or pushes
' the current field values to the form through FrmReset, SetLabelHelpText and DoRefresh, each of
' which re-invokes itself on the form's thread when needed. SortWrapper and its SortComparer order
' ListView items by one subitem's text, and ColHeader carries a sort direction.
Imports System.Windows.Forms

Public Class LayoutStatus


    ''' <summary>
    ''' Callers set these fields before and during LoadStatusForm; each tick copies them to the
    ''' form, so changes show within about a second.
    ''' </summary>
    Public StatusText As String
    Public OkButtonText As String
    ''' <summary>
    ''' The three tx strings reach the form only when it is created; FrmReset never sends them
    ''' again.
    ''' </summary>
    Public txTotalLayouts As String
    Public txTotalHeaders As String
    Public txTotalZeroAttrib As String
    Public TotalLayouts As Integer
    Public TotalHeaders As Integer
    Public TotalZeroAttrib As Integer
    ''' <summary>
    ''' Image1 goes to the form at load and on every tick, while Image2 and Image3 are sent only on
    ''' ticks.
    ''' </summary>
    Public Image1 As Integer = 0

    Public Image2 As Integer = 0
    Public Image3 As Integer = 0
    Public LabelHelpText As String
    ''' <summary>
    ''' Stopit makes the next tick close the form, Exited reports that the user closed it, Completed
    ''' enables OK, and StopTimer ends ticking after one more refresh.
    ''' </summary>
    Public Stopit As Boolean = False
    Public Exited As Boolean = False
    Public Completed As Boolean = False
    Public StopTimer As Boolean = False


    ''' <summary>
    ''' Shared by the tick handlers and disposed when LoadStatusForm returns.
    ''' </summary>
    Dim Frm As frmReport
    '
    ' Subroutine Name: LoadStatusForm
    '

    Sub LoadStatusForm()

        Try


            Frm = New frmReport
            'make sure we are on top
            Frm.TopMost = True

            Frm.OK_Button.Text = OkButtonText
            Frm.ToolStripStatusLabelDrawing.Text = StatusText
            Frm.strTotalLayouts = txTotalLayouts
            Frm.strTotalHeaders = txTotalHeaders
            Frm.strTotalZeroAttrib = txTotalZeroAttrib
            Frm.TotalLayouts = TotalLayouts
            Frm.TotalHeaders = TotalHeaders
            Timer1 = New Timer
            Frm.TotalZeroAttrib = TotalZeroAttrib
            Frm.Image1 = Image1
            ' Ticks are delivered through the message loop that ShowDialog runs, so they keep
            ' firing while the call below blocks.
            Timer1.Interval = 1000
            Timer1.Start()
            Frm.ShowDialog()

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Timer1.Stop()
            MsgBox("LoadStatusForm: " & Err.Description, vbSystemModal)
        Finally
            ' Runs however the Try exits, so both objects are released once the dialog has ended.
            If Timer1 IsNot Nothing Then Timer1.Dispose()
            If Frm IsNot Nothing Then Frm.Dispose()
        End Try

    End Sub

    Public WithEvents Timer1 As System.Windows.Forms.Timer

    Private Sub Timer1_Disposed(sender As System.Object, e As System.EventArgs) Handles Timer1.Disposed
        Try
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try

    End Sub

    Private Sub Timer1_Elapsed(sender As System.Object, e As EventArgs) Handles Timer1.Tick

        ' need to check here if the form has not changed status.. i.e. form closed 
        'Do comparison testing on the Frm called butoon if pressed tidy up else allow the process to run

        If Stopit = False Then   '  and do it if it is not stopped (It is stopped when paused and so we just exit the event
            ' An OK or Cancel result means the dialog was dismissed, so ticking stops and Exited
            ' tells the caller.
            If Frm.DialogResult = DialogResult.Cancel Or Frm.DialogResult = DialogResult.OK Then
                Exited = True
                Timer1.Stop()
                Exit Sub
            Else
                FrmReset()
            End If
        Else
            ' Closing the form ends ShowDialog, which lets LoadStatusForm reach its Finally.
            Timer1.Stop()
            Frm.Close()
        End If

    End Sub


    Private Delegate Sub DelgFrmReset()  ' just allocates the method available for the delegate

    Private Sub FrmReset()

        ' A call from a thread that does not own the form is re-run on the form's thread.
        If Frm.InvokeRequired Then
            Dim d As New DelgFrmReset(AddressOf FrmReset)
            Frm.Invoke(d)
        Else

            Try

                Frm.OK_Button.Text = OkButtonText
                Frm.ToolStripStatusLabelDrawing.Text = StatusText

                Frm.TotalLayouts = TotalLayouts
                Frm.TotalHeaders = TotalHeaders
                Frm.TotalZeroAttrib = TotalZeroAttrib
                Frm.Image1 = Image1
                Frm.Image2 = Image2
                Frm.Image3 = Image3
                ' Completed only ever enables the button; nothing here disables it again.
                If Completed = True Then
                    Frm.OK_Button.Enabled = True
                Else

                End If

                ' we need to action these events on the new UI thread
                SetLabelHelpText(LabelHelpText)
                DoRefresh()
                ' Stopping here leaves the form open with the values from this last update.
                If StopTimer = True Then
                    Timer1.Stop()
                End If


            Catch ex As ZwSoft.ZwCAD.Runtime.Exception

                ' if frm is closed values are lost, no error generated
            End Try
        End If

    End Sub
    Private Delegate Sub SetLabelHelpTextDelg(ByVal Value As String)
    Private Sub SetLabelHelpText(ByVal Value As String)

        Try


            If Frm.InvokeRequired Then
                Dim d As New SetLabelHelpTextDelg(AddressOf SetLabelHelpText)
                ' The argument is passed as an object array so the re-invoked call receives the
                ' same text.
                Frm.Invoke(d, New Object() {Value})
            Else
                Frm.LabelHelpText.Text = Value

            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub
    Private Delegate Sub meRefreshDelg()

    Public Sub DoRefresh()
        Try
            If Frm.InvokeRequired Then
                Dim d As New meRefreshDelg(AddressOf DoRefresh)
                Frm.Invoke(d)
            Else
                If Frm IsNot Nothing Then


                    ' The form rebuilds its display from the values just set, then repaints and
                    ' moves to the front.
                    Frm.UpdateForm()
                    Frm.Refresh()
                    Frm.BringToFront()
                End If

            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Sub


End Class


''' <summary>
''' Pairs a ListViewItem with a column index so the comparer can sort by that column's text.
''' </summary>
Public Class SortWrapper
    Friend sortItem As ListViewItem
    Friend sortColumn As Integer
    Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
        sortItem = Item
        sortColumn = iColumn
    End Sub

    Public ReadOnly Property Text() As String

        Get
            Return sortItem.SubItems(sortColumn).Text
        End Get

    End Property

    Public Class SortComparer
        Implements System.Collections.IComparer

        Private ascending As Boolean
        Public Sub New(ByVal asc As Boolean)
            ascending = asc
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim item1 As SortWrapper = DirectCast(x, SortWrapper)
            Dim item2 As SortWrapper = DirectCast(y, SortWrapper)
            Dim s1 As String = ""
            Dim s2 As String = ""
            ' A missing subitem counts as an empty string, so when ascending, short items come
            ' first; "" against "B" compares negative, and descending multiplies the result by -1.
            If item1.sortItem.SubItems.Count > item1.sortColumn Then
                s1 = item1.sortItem.SubItems(item1.sortColumn).Text
            End If
            If item2.sortItem.SubItems.Count > item2.sortColumn Then
                s2 = item2.sortItem.SubItems(item2.sortColumn).Text
            End If
            Return s1.CompareTo(s2) * IIf(ascending, 1, -1)
        End Function

    End Class
End Class


Public Class ColHeader
    Inherits ColumnHeader

    Public ascending As Boolean
    ''' <summary>
    ''' The ascending flag stores this column's sort direction for the code that handles clicks on
    ''' it.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
        Me.Text = text
        Me.Width = width
        Me.TextAlign = align
        ascending = asc
    End Sub
End Class
