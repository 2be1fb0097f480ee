Imports InputDoCom

''' <summary>
''' The VIP login dialog and its sign-in through the stand-in service.
''' </summary>
Public Class LoginTests
    Public Sub New()
        StartServer()
    End Sub

    <Fact>
    Public Sub EmptyFieldsRefusedSignInAndLinksGiveTheirActs()
        Dim box As New Ctrls.LogBox()
        Dim got As New List(Of String)
        AddHandler box.BtnACt, Sub(b, a) got.Add(b & ":" & a)
        ' The first Button is the sign-in button; each press with an empty field raises BtnACt
        ' naming that field's error.
        Dim login As Button = box.Controls.OfType(Of Button).First()
        Press(login)
        box._Userid = "user"
        Press(login)
        box._UserPass = "secret"
        ' With both fields filled, the service refuses while SignInAccepts is False, and LoginErr
        ' arrives later, hence the wait.
        Press(login)
        Assert.True(WaitFor(Function() got.Count = 3))
        ' Each LinkLabel raises its act with a page address; the order of Controls gives Reg
        ' before Vip.
        For Each link As LinkLabel In box.Controls.OfType(Of LinkLabel)
            Press(link)
        Next
        Assert.Equal(New String() {"Login:UserIdErr", "Login:PasswordErr", "Login:LoginErr", "Reg:http://vip.registrar.example/reg.asp", "Vip:http://vip.registrar.example/vip.asp"}, got)
    End Sub

    <Fact>
    Public Sub AcceptedSignInOpensMainFormAndClosesLogin()
        Dim f As New Login()
        f.Show()
        Dim box As Ctrls.LogBox = f.Controls.OfType(Of Ctrls.LogBox).First()
        box._Userid = "vip"
        box._UserPass = "secret"
        ' SignInAccepts is a shared switch on the server, restored in Finally so other facts keep
        ' the refusing default.
        StubServer.Server.SignInAccepts = True
        Try
            Press(box.Controls.OfType(Of Button).First())
            Assert.True(WaitFor(Function() f.IsDisposed))
        Finally
            StubServer.Server.SignInAccepts = False
        End Try
        Assert.Equal("vip", PublicFn.Userid)
        ' PublicFn keeps a 32-hex-digit digest rather than the typed password.
        Assert.Equal("5eb65d433a752f20d1da4eb86c784c8a", PublicFn.PassWord)
        Dim main As MainForm = Application.OpenForms.OfType(Of MainForm).Single()
        Assert.True(main.Visible)
        main.Close()
    End Sub
End Class
