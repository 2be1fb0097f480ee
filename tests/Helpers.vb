''' <summary>
''' Helpers of the tests: the stub server started once in this process, a message pump that
''' waits for a condition, and the press of a control as a user's click raises it.
''' </summary>
Module Helpers
    Private Started As Boolean = False

    Public Sub StartServer()
        SyncLock GetType(Helpers)
            If Started Then Exit Sub
            Dim s As New StubServer.Server(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry.txt"))
            s.Start()
            Started = True
        End SyncLock
    End Sub

    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until cond() Or Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return cond()
    End Function

    Public Sub Press(ByVal c As Control, Optional ByVal method As String = "OnClick", Optional ByVal arg As EventArgs = Nothing)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {If(arg, EventArgs.Empty)})
    End Sub
End Module
