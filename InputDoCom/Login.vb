' Runs a login window that hosts a LogBox control and reacts to its button events by label. On
' load it sizes the window, adds the LogBox, and starts a background thread that reads Age.dll.
' That thread reports label/value pairs into shared settings (Soft_Name, Ad_Url, DoReg_Page,
' User_Reg). A "VIPOK" login result stores the user id and hashed password in shared fields, shows
' MainForm and closes this window. "Reg" and "Vip" open a URL instead.
Imports DoLib
Imports System.Threading

''' <summary>
''' 登录
''' </summary>
Public Class Login
    Private NowLogBox As New Ctrls.LogBox()
    Private Sub Login_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Nowforms As MoluForm.FormSet
        Try
            Me.Text = "VIP用户登录器"
            '屏幕最大化不遮住状态条
            Me.MaximizedBounds = Screen.PrimaryScreen.WorkingArea
            '调用
            Nowforms = New MoluForm.FormSet(Me, False, Me.Text, True) '初始化时设置窗体
            With Nowforms
                ._MinSize = New Size(389, 280)
                ._CtrlType = MoluForm.FormCtrl.CtlType.PictureBoxForm
            End With
            With NowLogBox
                .Location = New Size(18, 54)
                .Size = New Size(358, 214)
                .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            End With
            AddHandler NowLogBox.BtnACt, AddressOf NowLogBox_BtnACt
            Me.Controls.Add(NowLogBox)
            NowLogBox.BringToFront()
            ' getPara is called last, after the LogBox is on the form and wired. Its reading runs
            ' on a separate thread, so the settings it fills may still be empty when the user
            ' first clicks.
            getPara()
        Catch ex As Exception

        End Try
    End Sub
#Region "回调"
    Public Delegate Sub DelegateHandler(str As String)

    Private Sub NowLogBox_BtnACt(ByVal btn As String, ByVal act As String)
        Dim InvokeA As DelegateHandler
        Select Case btn
            Case "Login"
                Select Case act
                    Case "UserIdErr" : MsgBox("用户名不能为空，请返回修改")
                    Case "PasswordErr" : MsgBox("密码不能为空，请返回修改")
                    Case "LoginErr" : MsgBox("账号或密码错误，请返回修改")
                    Case "VIPOK"
                        InvokeA = New DelegateHandler(AddressOf OpenForm)
                        ' Control.Invoke runs OpenForm on the thread that owns this form, so
                        ' MainForm is shown and this form closed from that thread.
                        Me.Invoke(InvokeA, "ok")
                    Case Else : MsgBox("未知错误，请稍后再试，或联系作者")
                End Select
            Case "Reg"
                ' User_Reg stays empty until the "VipBuy_Page" value arrives from getPara. Until
                ' then the URL passed in act is opened.
                If User_Reg = "" Then
                    OpenUrl(act)
                Else
                    OpenUrl(User_Reg)
                End If
            Case "Vip"
                MsgBox("无法获取您的VIP权限")
                If User_Reg = "" Then
                    OpenUrl(act)
                Else
                    OpenUrl(User_Reg)
                End If
        End Select
    End Sub

    Private Sub OpenForm()
        Userid = NowLogBox._Userid
        ' The shared PassWord gets the MD5Y result with length argument 32, not the typed
        ' password.
        PassWord = MD5Y(NowLogBox._UserPass, 32)
        MainForm.Show()
        Me.Close()
    End Sub

#End Region

#Region "Get参数"
    Private Sub getPara()
        Try
            Dim MyToList As FileToList = New FileToList(Application.StartupPath & "\Age.dll")
            AddHandler MyToList.MyReturn, AddressOf GetAll_MyReturn
            Dim TList As New System.Threading.Thread(AddressOf MyToList.GetList)
            TList.Start()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Labels not listed here are ignored. A repeated label overwrites the earlier value.
    ''' </summary>
    Private Sub GetAll_MyReturn(ByVal lab As String, ByVal re As String)
        Try
            Select Case lab
                Case "VipRule_name" : Soft_Name = re
                Case "VipRule_ad" : Ad_Url = re
                Case "DoReg_Page" : DoReg_Page = re
                Case "VipBuy_Page" : User_Reg = re
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
End Class
