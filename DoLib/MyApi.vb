''' <summary>
''' Builds request URLs for a domain-registrar web API from the constructor's values, either to
''' check whether a domain is registered or to register it for one year. Each URL goes to a
''' GetSource whose GetAll runs on a new thread, and its MyEvents strings are re-raised as MyReturn,
''' so subscribe to MyReturn before calling DoisReg or DoToReg.
''' </summary>
Public Class MyApi
    Dim ApiUrl As String = "http://registrar.example/api/"
    Dim NowDo As String = ""
    Dim Action As String = ""
    Dim Userid As String = ""
    Dim PassWord As String = ""
    Dim Dpass
    Public Event MyReturn(ByVal re As String)

    Public Sub New(ByVal D As String, ByVal U As String, ByVal P As String, ByVal Dp As String)
        NowDo = D
        Userid = U
        PassWord = P
        Dpass = Dp
    End Sub

    '域名是否注册
    Public Sub DoisReg()
        Dim url As String = ApiUrl & "DomainIsreg.asp?Dname=" & NowDo
        GetStage(url)
    End Sub

    '域名注册
    Public Sub DoToReg()
        ' The user ID, password and Dpass are percent-escaped, but the domain is appended as
        ' given.
        Dim url As String = ApiUrl & "domain_reg.asp?action=softdoreg&domain=" & NowDo & "&userid=" & Uri.EscapeDataString(Userid) & "&password=" & Uri.EscapeDataString(PassWord) & "&years=1&dopwd=" & Uri.EscapeDataString(Dpass)
        GetStage(url)
    End Sub

    Private Sub GetStage(ByVal url As String)
        Try
            Dim source As New GetSource(url)
            AddHandler source.MyEvents, AddressOf Source_MyEvents
            Dim gets As New Threading.Thread(AddressOf source.GetAll)
            gets.Start()
        Catch ex As Exception
            ' This Catch only covers creating the source and starting the thread, not errors
            ' raised later inside GetAll.
            RaiseEvent MyReturn("SerV_Err")
        End Try
    End Sub

    Private Sub Source_MyEvents(ByVal re As String)
        ' If GetAll raises MyEvents on the worker thread, MyReturn handlers also run on that
        ' thread.
        RaiseEvent MyReturn(re)
    End Sub


End Class
