Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a piece of the program on an STA thread of its own and drives its windows from a WinForms timer on that
''' thread, step by step: each step waits for its window (a form of a type, or a message box, whose text is
''' recorded) and acts on it. A message box no step waits for is recorded and closed with its first button; an
''' exception dialog is recorded and closed. The run fails when it outlasts its timeout.
''' </summary>
Friend Class Ui

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    Private ReadOnly m_Steps As New Queue(Of KeyValuePair(Of Func(Of Form), Action(Of Form)))
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private ReadOnly m_All As New HashSet(Of Form)

    ''' <summary>Waits for a visible form of the type named (with no message box over it) and acts on it.</summary>
    Public Function OnForm(ByVal typeName As String, ByVal action As Action(Of Form)) As Ui
        m_Steps.Enqueue(New KeyValuePair(Of Func(Of Form), Action(Of Form))(
            Function() If(MessageBoxOpen() Is Nothing, OpenForms().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible AndAlso f.IsHandleCreated), Nothing), action))
        Return Me
    End Function

    ''' <summary>Waits for a message box, records its text and clicks the button with this text (OK, Yes, No ...).</summary>
    Public Function Answer(ByVal button As String) As Ui
        m_Steps.Enqueue(New KeyValuePair(Of Func(Of Form), Action(Of Form))(
            Function() MessageBoxOpen(), Sub(f)
                                             Messages.Add(MessageText(f))
                                             Click(f, button)
                                         End Sub))
        Return Me
    End Function

    Public ReadOnly Property Done As Boolean
        Get
            Return m_Steps.Count = 0
        End Get
    End Property

    ''' <summary>Runs body on an STA thread of its own while the steps drive it; returns when body has returned.</summary>
    Public Sub Run(ByVal body As Action, Optional ByVal timeoutSeconds As Integer = 120)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                                AddHandler timer.Tick, Sub() Tick()
                                timer.Start()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                Finally
                                    m_Over = True
                                    timer.Stop()
                                    timer.Dispose()
                                    For Each f As Form In m_All
                                        If Not f.IsDisposed Then f.Dispose()
                                    Next
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(timeoutSeconds * 1000) Then
            Throw New TimeoutException("UI run did not end; steps left: " & m_Steps.Count & "; messages: " & String.Join(" | ", Messages) & "; unexpected: " & String.Join(" | ", Unexpected) & "; forms: " & m_LastForms)
        End If
        If failure IsNot Nothing Then Throw New Exception("UI run failed: " & failure.ToString(), failure)
    End Sub

    ''' <summary>Runs the program as it starts (its entry point, no arguments).</summary>
    Public Sub RunProgram(Optional ByVal timeoutSeconds As Integer = 120)
        Run(Sub() GetType(TelreVia.frmRegForm).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}), timeoutSeconds)
    End Sub

    Private m_Pending As Boolean = False

    Private m_LastForms As String = ""

    Private m_Over As Boolean = False

    Private Sub Tick()
        If m_Over Then Return
        m_LastForms = String.Join(", ", OpenForms().Select(Function(f) f.GetType().Name & If(f.Visible, "+", "-")))
        m_All.UnionWith(OpenForms())
        If m_Pending Then Return
        For Each f As Form In OpenForms()
            If f.GetType().Name = "ThreadExceptionDialog" AndAlso m_Seen.Add(f) Then
                Unexpected.Add("EXCEPTION: " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                f.BeginInvoke(New MethodInvoker(Sub() f.Close()))
                Return
            End If
        Next
        If m_Steps.Count > 0 Then
            Dim f As Form = m_Steps.Peek().Key.Invoke()
            If f IsNot Nothing Then
                Dim action As Action(Of Form) = m_Steps.Dequeue().Value
                If f.GetType().Name = "MessageBoxForm" Then m_Seen.Add(f)
                m_Pending = True
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    m_Pending = False
                                                    action(f)
                                                End Sub))
                Return
            End If
        End If
        Dim box As Form = MessageBoxOpen()
        If box IsNot Nothing AndAlso m_Seen.Add(box) Then
            Unexpected.Add(MessageText(box))
            Messages.Add(MessageText(box))
            box.BeginInvoke(New MethodInvoker(Sub() AllControls(box).OfType(Of Button)().First().PerformClick()))
        End If
    End Sub

    Private Function MessageBoxOpen() As Form
        Return OpenForms().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso Not m_Seen.Contains(f))
    End Function

    ''' <summary>The open forms of this run's thread (forms of other threads may linger in the list).</summary>
    Public Shared Function OpenForms() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) Not f.IsDisposed AndAlso Not f.InvokeRequired).ToList()
    End Function

    Public Shared Function MessageText(ByVal box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
    End Function

    Private Shared Sub Click(ByVal box As Form, ByVal button As String)
        Dim b As Button = AllControls(box).OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
        If b Is Nothing Then Throw New InvalidOperationException("no button " & button & " on: " & MessageText(box))
        b.PerformClick()
    End Sub

    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The control of a form by its name.</summary>
    Public Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

End Class
