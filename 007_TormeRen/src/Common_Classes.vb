' Shows a modal report dialog and keeps it in step with counters, texts and flags that other code
' writes into public fields, and also provides helpers for sorting ListView columns. LayoutStatus
' copies its fields into a frmReport, starts a one-second Windows Forms timer and then blocks in
' ShowDialog. Each tick does one of three things: it records that the user closed the dialog,
' pushes the current field values to the form, or closes the form once Stopit is set. SortWrapper
' pairs a ListViewItem with a column index so that SortComparer can order items by that subitem's
' text, and ColHeader carries a sort direction for its column.
Imports Teigha.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports System.Drawing
Imports System.Collections.Generic

Public Class LayoutStatus


#Region "Public Variables"

    Public StatusText As String
    Public OkButtonText As String
    Public txTotalLayouts As String
    Public txTotalHeaders As String
    Public txTotalZeroAttrib As String
    Public TotalLayouts As Integer
    Public TotalHeaders As Integer
    Public TotalZeroAttrib As Integer
    Public Image1 As Integer = 0
    Public Image2 As Integer = 0
    Public Image3 As Integer = 0
    Public LabelHelpText As String
    ''' <summary>
    ''' When set, the next tick stops the timer and closes the dialog instead of refreshing it.
    ''' </summary>
    Public Stopit As Boolean = False
    ''' <summary>
    ''' Set by a tick once the dialog's DialogResult is OK or Cancel, so callers can tell that the
    ''' user ended the dialog.
    ''' </summary>
    Public Exited As Boolean = False
    ''' <summary>
    ''' Can only enable the OK button; nothing here disables it again.
    ''' </summary>
    Public Completed As Boolean = False
    ''' <summary>
    ''' Checked after each refresh; stopping the timer freezes the displayed values but leaves the
    ''' dialog open.
    ''' </summary>
    Public StopTimer As Boolean = False
    Private Frm As frmReport
    Public WithEvents Timer1 As Timer


#End Region


#Region "Public Methods"

    Public Sub LoadStatusForm()
        Try
            Frm = New frmReport
            Frm.TopMost = True
            Frm.OK_Button.Text = OkButtonText
            Frm.ToolStripStatusLabelDrawing.Text = StatusText
            Frm.strTotalLayouts = txTotalLayouts
            Frm.strTotalHeaders = txTotalHeaders
            Frm.strTotalZeroAttrib = txTotalZeroAttrib
            Frm.TotalLayouts = TotalLayouts
            Frm.TotalHeaders = TotalHeaders
            Timer1 = New Windows.Forms.Timer
            Frm.TotalZeroAttrib = TotalZeroAttrib
            ' Only Image1 is copied here; Image2 and Image3 first reach the form on the first
            ' tick's refresh.
            Frm.Image1 = Image1

            ' The timer must start before ShowDialog, which blocks until the form closes; the
            ' ticks run on the dialog's message loop, so field changes appear at most once a
            ' second.
            Timer1.Interval = 1000
            Timer1.Start()
            Frm.ShowDialog()

        Catch ex As System.Exception
            Timer1.Stop()
            MsgBox("LoadStatusForm: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    Private Sub Timer1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Disposed

        Try
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Stopit = False Then
            ' DialogResult stays None while the dialog is open, so OK or Cancel means it has been
            ' closed.
            If Frm.DialogResult = Windows.Forms.DialogResult.Cancel Or Frm.DialogResult = Windows.Forms.DialogResult.OK Then
                Exited = True
                Timer1.Stop()
            Else
                FrmReset()
            End If
        Else
            Timer1.Stop()
            Frm.Close()
        End If
    End Sub

#End Region

#Region "Form Control Methods"

    Private Delegate Sub DelgFrmReset()
    ''' <summary>
    ''' Re-invokes itself on the form's thread if needed, then copies every field to the form; any
    ''' exception is swallowed, so a failed refresh simply waits for the next tick.
    ''' </summary>
    Private Sub FrmReset()
        If Frm.InvokeRequired Then
            Dim Delg As New DelgFrmReset(AddressOf FrmReset)
            Frm.Invoke(Delg)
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
                If Completed = True Then Frm.OK_Button.Enabled = True
                ' Both helpers do their own thread check, which passes here because this code
                ' already runs on the form's thread.
                SetLabelHelpText(LabelHelpText)
                DoRefresh()
                If StopTimer = True Then Timer1.Stop()

            Catch ex As System.Exception
            End Try
        End If

    End Sub

#End Region

    Private Delegate Sub SetLabelHelpTextDelg(ByVal Value As String)
    Private Sub SetLabelHelpText(ByVal Value As String)
        Try
            If Frm.InvokeRequired Then
                Dim delg As New SetLabelHelpTextDelg(AddressOf SetLabelHelpText)
                Frm.Invoke(delg, New Object() {Value})
            Else

                Frm.LabelHelpText.Text = Value
            End If
        Catch ex As System.Exception
        End Try
    End Sub


    Private Delegate Sub meRefreshDelg()
    Sub DoRefresh()
        Try
            If Frm.InvokeRequired Then
                Dim delg1 As New meRefreshDelg(AddressOf DoRefresh)
                Frm.Invoke(delg1)
            Else
                If Not Frm Is Nothing Then
                    Frm.UpdateForm()
                    Frm.Refresh()
                    ' Runs on every refresh, so the dialog returns to the front about once a
                    ' second while the timer runs.
                    Frm.BringToFront()
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub


End Class


''' <summary>
''' Lets a collection of wrappers be sorted by one column's text while each wrapper still points to
''' its original ListViewItem.
''' </summary>
Public Class SortWrapper

    Friend sortItem As ListViewItem
    Friend sortColumn As Integer

    Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
        sortItem = Item
        sortColumn = iColumn
    End Sub

        Public ReadOnly Property Text() As String
            Get
                ' Indexes the subitem directly, so sortColumn must be less than SubItems.Count
                ' here, unlike Compare, which falls back to an empty string.
                Return sortItem.SubItems(sortColumn).Text
            End Get
        End Property

        Public Class SortComparer
            Implements IComparer

            Private ascending As Boolean

            Public Sub New(ByVal asc As Boolean)
                ascending = asc
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

                Dim Sort1 As SortWrapper = DirectCast(x, SortWrapper)
                Dim Sort2 As SortWrapper = DirectCast(y, SortWrapper)

                Dim Value1 As String = ""
                Dim Value2 As String = ""

                ' An item without the sort column compares as an empty string, so it sorts before
                ' any non-empty text in ascending order.
                If Sort1.sortItem.SubItems.Count > Sort1.sortColumn Then
                    Value1 = Sort1.sortItem.SubItems(Sort1.sortColumn).Text

                End If
                If Sort2.sortItem.SubItems.Count > Sort2.sortColumn Then
                    Value2 = Sort2.sortItem.SubItems(Sort2.sortColumn).Text
                End If

                ' The string comparison is culture-sensitive, and its sign is flipped for
                ' descending order; for example, "b" against "a" gives 1 when ascending and -1
                ' when descending.
                Compare = Value1.CompareTo(Value2) * IIf(ascending, 1, -1)
            End Function
        End Class

    End Class

    Public Class ColHeader
        Inherits Windows.Forms.ColumnHeader
        ''' <summary>
        ''' Stores the direction to use for this column; nothing in this class changes it after
        ''' construction.
        ''' </summary>
        Public ascending As Boolean
        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
            MyBase.New()

            Me.Text = text
            Me.Width = width
            TextAlign = align
            ascending = asc
        End Sub
    End Class
