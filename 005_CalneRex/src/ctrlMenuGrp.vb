' A collapsible menu-group control that turns tool-strip clicks into host events or CAD commands.
' On load, its height comes from xRows. Button1 expands the control and starts Timer1, which
' checks every two seconds whether the mouse has left and collapses the control if so. Each height
' change is reported through ChangeHeight so the host can lay out again. Separately, Timer2 raises
' LeaveMe three seconds after the last mouse enter or hover.
Option Strict Off

Imports System.Threading

Public Class ctrlMenuGrp
    Public xCAD As String = "zwcad"

    Public Event CallPalette(ByVal NameId As String)
    Public Event CallDialog(ByVal NameId As String)
    Public Event CallSub(ByVal NameId As String)
    Public Acad As ZWCAD.ZcadApplication

    Dim MyDoc As ZWCAD.ZcadDocument
    ''' <summary>
    ''' Number of 25-pixel rows in the extent panel; zero or less makes Button1 do nothing.
    ''' </summary>
    Public xRows As Integer = 0
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents Timer2 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Subtracted from the screen mouse position in Timer1Tick, so together with myTop it must map
    ''' screen coordinates into the coordinate space that Left, Top, Right and Bottom are measured
    ''' in.
    ''' </summary>
    Public myLeft As Integer = 0
    Public myTop As Integer = 0
    Public GotMouse As Boolean = False
    Public Event LeaveMe()
    Public Event BringMeToFront(ByVal Frm As Control)
    Public Event BringPalettesToFront()
    Public Event ChangeHeight(ByVal H1 As Integer)

    Private Sub ctrlMenuGrp_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    End Sub

    Private Sub ctrlMenuGrp_Load(sender As Object, e As EventArgs) Handles Me.Load

        Timer1 = New System.Windows.Forms.Timer
        Timer1.Interval = 2000

        Timer2 = New System.Windows.Forms.Timer
        Timer2.Interval = 3000

        Button1.Text = Tag
        Button2.Text = Tag

        PanelBase.Height = 50
        PanelExtent.Visible = True
        PanelExtent.Top = 50
        Button1.Visible = False
        Button2.Visible = False
        ' With three rows the control starts at 50 + 75 = 125 pixels.
        Me.Height = 50 + xRows * 25
        RaiseEvent ChangeHeight(Me.Height)

    End Sub

#Region "Events and subs"
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If xRows <= 0 Then Exit Sub
        Me.BringToFront()
        RaiseEvent BringMeToFront(Me)
        PanelExtent.Visible = True
        Button1.Visible = False
        ' With three rows the control grows to 170 pixels and the extent panel to 99.
        Me.Height = xRows * 25 + 95
        PanelExtent.Height = xRows * 25 + 24
        RaiseEvent ChangeHeight(Me.Height)
        Timer1.Start()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click

    End Sub

    Private Sub PanelExtent_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles PanelExtent.LostFocus

    End Sub

    ''' <summary>
    ''' Collapses to a fixed 71 pixels whatever xRows is, and stops the polling so that the next
    ''' expansion starts it again.
    ''' </summary>
    Private Sub CollapseMe()
        If Timer1.Enabled Then Timer1.Stop()
        PanelExtent.Visible = False
        Button1.Visible = True
        Me.Height = 71
        RaiseEvent ChangeHeight(Me.Height)
        RaiseEvent BringPalettesToFront()
    End Sub

    Private Sub Timer1Tick() Handles Timer1.Tick
        Dim xX As Integer = MousePosition.X - myLeft
        Dim xY As Integer = MousePosition.Y - myTop
        ' A point exactly on an edge counts as inside, so the control stays open.
        If xX > Me.Right Or xX < Me.Left Or xY > Me.Bottom Or xY < Me.Top Then CollapseMe()
    End Sub

    ''' <summary>
    ''' The sender is read late-bound (Option Strict Off), so it must expose Tag, OwnerItem, Image,
    ''' Text and ToolTipText.
    ''' </summary>
    Public Sub ToolStripButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim TagId As String = sender.Tag.ToString
        Dim owneritem As Object = sender.owneritem
        If TypeOf owneritem Is ToolStripSplitButton Then
            Dim owner As ToolStripSplitButton = DirectCast(owneritem, ToolStripSplitButton)
            ' The owning split button takes on the chosen item's tag, image and text, so its face
            ' shows the last choice.
            owner.Tag = sender.Tag
            owner.Image = sender.Image
            owner.Text = sender.Text
            owner.ToolTipText = sender.ToolTipText
        End If
        Try
            CollapseMe()
            ' The first two characters pick the route and the rest is the name; for example,
            ' "2#Layers" raises CallDialog("Layers"). Any other tag is sent whole as a CAD
            ' command.
            If Mid(TagId, 1, 2) = "1#" Then
                Dim Name1 As String = Mid(TagId, 3)
                RaiseEvent CallPalette(Name1)
            ElseIf Mid(TagId, 1, 2) = "2#" Then
                Dim Name2 As String = Mid(TagId, 3)
                RaiseEvent CallDialog(Name2)
            ElseIf Mid(TagId, 1, 2) = "3#" Then
                Dim Name3 As String = Mid(TagId, 3)
                RaiseEvent CallSub(Name3)
            Else
                ' The worker thread sends through the CAD's application object, which runs the
                ' command on the CAD's thread once this handler has returned (the menu is closed
                ' by then, so the send does not go through this control).
                Dim myThread As New Threading.Thread(AddressOf SendCommand)
                myThread.Start(TagId)
                Thread.Sleep(200)
                RaiseEvent LeaveMe()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Delegate Sub DelgSendcommand(ByVal Command As String)
    Private Sub SendCommand(ByVal Command As String)
            Try
                ' If no running instance is found, the error is shown to the user and nothing is sent.
                Acad = GetObject(, "ZwCAD+.Application")
                MyDoc = Acad.ActiveDocument
                MyDoc.SendCommand(Command)
            Catch ex As Exception
                ' The failing command text is used as the message box caption.
                MessageBox.Show(ex.Message, Command, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
            End Try
    End Sub

    Private Sub Button1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.MouseLeave
    End Sub

    Private Sub ctrlMenuGrp_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        Exit Sub
    End Sub

    Private Sub ctrlMenuGrp_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        Timer2Reset()
    End Sub

    Private Sub ctrlMenuGrp_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseHover
        Timer2Reset()
    End Sub

    ''' <summary>
    ''' Calling Start alone on a running timer leaves its countdown unchanged, so the timer is
    ''' stopped first to restart the full three seconds.
    ''' </summary>
    Public Sub Timer2Reset()
        Timer2.Stop()
        Timer2.Start()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Stopping here makes LeaveMe fire once per countdown instead of every three seconds.
        Timer2.Stop()
        RaiseEvent LeaveMe()
    End Sub
#End Region

End Class
