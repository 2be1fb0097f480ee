' Stand-in for the hosts that the program and DoLib talk to and that can't be had here: the WHOIS
' servers (port 43) of com, net, org, info and cn, and on port 80 the zgsj API that DomainQ asks
' about .cn names, the registrar API of MyApi and the VIP sign-in service of LogBox. It answers
' from registry.txt beside it; hosts.sh points their host names at 127.0.0.1.
Public Class Server
    ''' <summary>
    ''' Each registered name with its row "name|created|updated|expires|status|email"; an empty
    ''' date leaves its line out of the WHOIS reply.
    ''' </summary>
    Private Registry As New Dictionary(Of String, String())
    ''' <summary>
    ''' The sign-in service refuses everyone; only a test's own call sets this.
    ''' </summary>
    Public Shared SignInAccepts As Boolean = False

    Public Shared Sub Main()
        Dim s As New Server(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry.txt"))
        s.Start()
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal registryFile As String)
        For Each line As String In IO.File.ReadAllLines(registryFile)
            Dim f() As String = line.Split("|"c)
            If f.Length = 6 Then Registry(f(0).ToLower()) = f
        Next
    End Sub

    Public Sub Start()
        Listen(43, AddressOf Whois)
        Listen(80, AddressOf Http)
    End Sub

    ''' <summary>
    ''' Serves each connection on the thread pool, side by side, and closes it after the answer.
    ''' </summary>
    Private Sub Listen(ByVal port As Integer, ByVal handler As Func(Of IO.Stream, String))
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim c As TcpClient = l.AcceptTcpClient()
                                    ThreadPool.QueueUserWorkItem(Sub()
                                                                     Try
                                                                         Dim b() As Byte = Text.Encoding.UTF8.GetBytes(handler(c.GetStream()))
                                                                         ' One write, so the reply arrives in one read.
                                                                         c.GetStream().Write(b, 0, b.Length)
                                                                     Catch ex As Exception
                                                                     End Try
                                                                     c.Close()
                                                                 End Sub)
                                Loop
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Function ReadLine(ByVal s As IO.Stream) As String
        Dim line As New Text.StringBuilder
        Do
            Dim b As Integer = s.ReadByte()
            If b < 0 Or b = 10 Then Return line.ToString().TrimEnd(ChrW(13))
            line.Append(ChrW(b))
        Loop
    End Function

    Private Function Whois(ByVal s As IO.Stream) As String
        Dim name As String = ReadLine(s).Trim().ToLower()
        Dim last As String = ">>> Last update of WHOIS database: " & DateTime.UtcNow.ToString("s") & "Z <<<" & vbCrLf
        If Not Registry.ContainsKey(name) Then Return "No match for """ & name.ToUpper() & """." & vbCrLf & last
        Dim f() As String = Registry(name)
        Dim r As String = "Domain Name: " & name.ToUpper() & vbCrLf & "Registrar WHOIS Server: whois.crsnic.net" & vbCrLf
        If f(2) <> "" Then r &= "Updated Date: " & f(2) & vbCrLf
        If f(1) <> "" Then r &= "Creation Date: " & f(1) & vbCrLf
        If f(3) <> "" Then r &= "Registry Expiry Date: " & f(3) & vbCrLf
        Return r & "Domain Status: " & f(4) & vbCrLf & "Registrar Abuse Contact Email: " & f(5) & vbCrLf & last
    End Function

    ''' <summary>
    ''' The zgsj API and the registrar's DomainIsreg.asp say whether d_name or Dname is registered;
    ''' domain_reg.asp is a purchase and answers unpaid; login.asp is the sign-in service.
    ''' </summary>
    Private Function Http(ByVal s As IO.Stream) As String
        Dim request() As String = ReadLine(s).Split(" "c)
        Dim length As Integer = 0
        Dim h As String = ReadLine(s)
        Do While h <> ""
            If h.ToLower().StartsWith("content-length:") Then length = CInt(h.Substring(15).Trim())
            h = ReadLine(s)
        Loop
        For i As Integer = 1 To length
            s.ReadByte()
        Next
        Dim path As String = request(1).Split("?"c)(0).ToLower()
        Dim name As String = ""
        For Each p As String In Mid(request(1), Len(path) + 2).Split("&"c)
            If p.ToLower().StartsWith("d_name=") Or p.ToLower().StartsWith("dname=") Then name = p.Substring(p.IndexOf("=") + 1).ToLower()
        Next
        Dim body As String
        If path.EndsWith("/agentserver/assist/") Or path.EndsWith("/domainisreg.asp") Then
            body = "<returninfo>" & If(Registry.ContainsKey(name), "yes", "no") & "</returninfo>"
        ElseIf path.EndsWith("/domain_reg.asp") Then
            body = "unpaid"
        ElseIf path.EndsWith("/login.asp") Then
            body = If(SignInAccepts, "VIP", "NO")
        Else
            Return "HTTP/1.0 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf
        End If
        Return "HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf & body
    End Function
End Class
