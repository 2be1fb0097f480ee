Namespace Ctrls
    ''' <summary>
    ''' The VIP login box: user id, password, a login button and the 注册 and VIP links. BtnACt
    ''' reports each press: ("Login", answer), ("Reg", page) and ("Vip", page).
    ''' </summary>
    Public Class LogBox
        Inherits UserControl
        Private IdBox As New TextBox
        Private PassBox As New TextBox
        Private WithEvents LoginBtn As New Button
        Private WithEvents RegLink As New LinkLabel
        Private WithEvents VipLink As New LinkLabel
        ''' <summary>
        ''' The sign-in service answers "VIP" for a VIP user and "NO" for a wrong id or password.
        ''' </summary>
        Private LoginUrl As String = "http://vip.registrar.example/login.asp"
        Private RegPage As String = "http://vip.registrar.example/reg.asp"
        Private VipPage As String = "http://vip.registrar.example/vip.asp"
        Public Event BtnACt(ByVal btn As String, ByVal act As String)

        Public Sub New()
            Dim y As Integer = 10
            For Each c As Control In New Control() {New Label With {.Text = "用户名："}, IdBox, New Label With {.Text = "密码："}, PassBox}
                c.SetBounds(10, y, 300, 22)
                y += 24
                Controls.Add(c)
            Next
            PassBox.UseSystemPasswordChar = True
            LoginBtn.Text = "登录"
            LoginBtn.SetBounds(10, y + 6, 80, 28)
            RegLink.Text = "注册"
            RegLink.SetBounds(110, y + 12, 60, 22)
            VipLink.Text = "VIP"
            VipLink.SetBounds(180, y + 12, 60, 22)
            Controls.AddRange(New Control() {LoginBtn, RegLink, VipLink})
        End Sub
        Public Property _Userid() As String
            Get
                Return IdBox.Text
            End Get
            Set(ByVal value As String)
                IdBox.Text = value
            End Set
        End Property
        Public Property _UserPass() As String
            Get
                Return PassBox.Text
            End Get
            Set(ByVal value As String)
                PassBox.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Sends the id and the password's MD5 to the sign-in service on a thread of its own, so the
        ''' answer comes back off the form's thread.
        ''' </summary>
        Private Sub LoginBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoginBtn.Click
            If IdBox.Text = "" Then
                RaiseEvent BtnACt("Login", "UserIdErr")
            ElseIf PassBox.Text = "" Then
                RaiseEvent BtnACt("Login", "PasswordErr")
            Else
                Dim Http As New DoLib.HttpPostGet("Login", LoginUrl, "userid=" & IdBox.Text & "&password=" & MD5Y(PassBox.Text, 32))
                AddHandler Http.MyEvents, AddressOf Http_MyEvents
                Dim t As New Threading.Thread(AddressOf Http.PostHttp)
                t.Start()
            End If
        End Sub
        Private Sub Http_MyEvents(ByVal lab As String, ByVal re As String)
            Select Case re
                Case "VIP" : RaiseEvent BtnACt(lab, "VIPOK")
                Case "NO" : RaiseEvent BtnACt(lab, "LoginErr")
                Case Else : RaiseEvent BtnACt(lab, "ServerErr")
            End Select
        End Sub
        Private Sub RegLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RegLink.Click
            RaiseEvent BtnACt("Reg", RegPage)
        End Sub
        Private Sub VipLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VipLink.Click
            RaiseEvent BtnACt("Vip", VipPage)
        End Sub
    End Class
End Namespace
