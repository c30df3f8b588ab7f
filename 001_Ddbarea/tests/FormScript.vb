''' <summary>
''' Plays the user's part while a command's modal forms are open: from a WinForms timer, each step
''' waits until its form is on top, then acts on it. A form that no step expects is closed after a
''' few seconds, so a wrong path fails its test instead of hanging it.
''' </summary>
Friend Class FormScript
    Private ReadOnly steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private WithEvents Ticker As New Timer With {.Interval = 50}
    Private idleTicks As Integer
    Public ReadOnly Messages As New List(Of String)

    Public Function Act(Of T As Form)(action As Action(Of T)) As FormScript
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(form) TypeOf form Is T, Sub(form) action(form)))
        Return Me
    End Function

    ''' <summary>Notes the message box's text and presses its button ("OK", "Yes" or "No").</summary>
    Public Function Answer(button As String) As FormScript
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(form) MessageText(form) IsNot Nothing,
            Sub(form)
                Messages.Add(MessageText(form))
                form.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
            End Sub))
        Return Me
    End Function

    ''' <summary>Presses Cancel in the file dialog, a form that Mono nests in CommonDialog.</summary>
    Public Function CancelFileDialog() As FormScript
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(form) form.GetType().DeclaringType Is GetType(CommonDialog), Sub(form) form.CancelButton.PerformClick()))
        Return Me
    End Function

    ''' <summary>Runs the host's command line; every step must have been taken.</summary>
    Public Sub Run(host As GrxHost.Host)
        Ticker.Start()
        host.Run()
        Ticker.Stop()
        Assert.Empty(steps)
    End Sub

    Private Shared Function MessageText(form As Form) As String
        Dim field = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, field.GetValue(form))
    End Function

    ' The action is posted, so a form that it opens runs its own loop while the timer goes on.
    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If top Is Nothing Then Exit Sub
        If steps.Count > 0 AndAlso steps.Peek().Key(top) Then
            Dim action = steps.Dequeue().Value
            idleTicks = 0
            top.BeginInvoke(Sub() action(top))
        Else
            idleTicks += 1
            If idleTicks > 100 Then top.Close()
        End If
    End Sub
End Class
