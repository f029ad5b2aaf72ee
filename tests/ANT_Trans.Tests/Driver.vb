''' <summary>
''' Drives the dialogs of a test as a user would: a WinForms timer runs the steps one after another while the
''' test thread waits in ShowDialog, MsgBox, InputBox or the file dialog. A step is retried on each tick until it
''' returns True. Steps that open a modal dialog do so through BeginInvoke (Ui.Later), so that the timer keeps
''' ticking. On a failure or after the time limit every open form is closed, so no test hangs.
''' </summary>
Friend Class Driver

    Private ReadOnly names As New List(Of String)
    Private ReadOnly steps As New List(Of Func(Of Boolean))
    Private ReadOnly failures As New List(Of String)
    Private pos As Integer
    Private aborting As Boolean
    Private deadline As Date
    Private WithEvents Tmr As New Timer With {.Interval = 100}

    ''' <summary>A step that is retried until it returns True.</summary>
    Sub Await(name As String, stepFunc As Func(Of Boolean))
        names.Add(name)
        steps.Add(stepFunc)
    End Sub

    ''' <summary>A step that runs once.</summary>
    Sub [Do](name As String, act As Action)
        Await(name, Function()
                        act()
                        Return True
                    End Function)
    End Sub

    ''' <summary>Runs body (which shows the dialog and blocks) while the steps drive it; asserts all went well.</summary>
    Sub Run(body As Action, Optional seconds As Integer = 60)
        deadline = Date.Now.AddSeconds(seconds)
        Tmr.Start()
        Try
            body()
        Catch ex As Exception
            failures.Add("body: " & ex.ToString())
        Finally
            Tmr.Stop()
        End Try
        If failures.Count = 0 AndAlso pos < steps.Count Then failures.Add("step not reached: " & names(pos))
        Assert.True(failures.Count = 0, String.Join(vbLf, failures))
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles Tmr.Tick
        If aborting Then
            Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
            If f IsNot Nothing Then f.BeginInvoke(New Action(AddressOf f.Close))
            Return
        End If
        If pos >= steps.Count Then Return
        If Date.Now > deadline Then
            failures.Add("time out at step: " & names(pos))
            aborting = True
            Return
        End If
        Dim i As Integer = pos
        pos += 1
        Dim done As Boolean
        Try
            done = steps(i)()
        Catch ex As Exception
            failures.Add(names(i) & ": " & ex.Message)
            aborting = True
            Return
        End Try
        If Not done Then pos = i
    End Sub

End Class
