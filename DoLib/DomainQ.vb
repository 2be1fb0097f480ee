' Looks up a domain's registration state over the WHOIS protocol and fills the shared DoInfo with
' the result. DoMainIsReg drives everything: GetServer picks a server from the suffix table,
' doWhoisQuery fetches the reply, a phrase regex decides whether the domain is free, and the date
' and status extractors plus Dostr fill in the rest of DoInfo. Results leave through the ReDoinfo
' event rather than a return value. For cn domains whose creation date cannot be read, the check
' is handed to a GetSource worker thread, and its MyEvents handler raises ReDoinfo instead.
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Net.Sockets
Public Class DomainQ
    ''' <summary>
    ''' Entries take the form of a pipe, a suffix, a comma and a host. GetServer searches for the
    ''' pipe, suffix and comma together, so a suffix only matches a whole key, and the first
    ''' occurrence wins.
    ''' </summary>
    Private WhoisTable As String = "whois.centralnic.net|com,whois.crsnic.net|cn,whois.cnnic.net.cn|net,whois.crsnic.net|org,whois.publicinterestregistry.net|edu,whois.educause.net|mil,whois.nic.mil|aero,whois.information.aero|biz,whois.nic.biz|info,whois.afilias.info|mobi,whois.dotmobiregistry.net|museum,whois.museum|name,whois.nic.name|pro,whois.registrypro.pro|travel,whois.nic.travel|ac,whois.nic.ac|ae,whois.aeda.net.ae|af,whois.nic.af|ag,whois.nic.ag|am,whois.nic.am|as,whois.nic.as|at,whois.nic.at|au,whois.ausregistry.net.au|be,whois.dns.be|bg,whois.register.bg|bj,whois.nic.bj|br,whois.nic.br|bz,whois.belizenic.bz|ca,whois.cira.ca|cd,whois.nic.cd|ch,whois.nic.ch|ci,www.nic.ci|ck,whois.nic.ck|cl,whois.nic.cl|cx,whois.nic.cx|cz,whois.nic.cz|de,whois.denic.de|dk,whois.dk-hostmaster.dk|eu,whois.eu|fi,whois.ficora.fi|fj,whois.usp.ac.fj|fo,whois.ripe.net|fr,whois.nic.fr|gd,whois.adamsnames.tc|gg,whois.channelisles.net|gm,whois.ripe.net|gs,whois.nic.gs|hk,whois.hkirc.hk|hu,whois.nic.hu|id,whois.idnic.net.id|ie,whois.domainregistry.ie|il,whois.isoc.org.il|in,whois.registry.in|io,whois.nic.io|ir,whois.nic.ir|is,whois.isnet.is|it,whois.nic.it|je,whois.channelisles.net|jp,whois.jprs.jp|kg,whois.domain.kg|kr,whois.nic.or.kr|kz,whois.nic.kz|la,whois.nic.la|li,whois.nic.li|lk,whois.nic.lk|lt,whois.domreg.lt|lu,whois.dns.lu|lv,whois.nic.lv|mc,whois.ripe.net|my,whois.mynic.net.my|na,whois.na-nic.com.na|nc,whois.nc|nf,whois.nic.nf|nl,whois.domain-registry.nl|no,whois.norid.no|nu,whois.nic.nu|pe,kero.yachay.pe|pl,whois.dns.pl|pm,whois.nic.fr|pt,whois.dns.pt|re,whois.nic.fr|ro,whois.rotld.ro|ru,whois.ripn.net|sa,saudinic.net.sa|sb,whois.nic.net.sb|se,whois.nic-se.se|sg,whois.nic.net.sg|sh,whois.nic.sh|si,whois.arnes.si|sk,whois.sk-nic.sk|sm,whois.ripe.net|st,whois.nic.st|su,whois.ripn.net|tc,whois.adamsnames.tc|tf,whois.nic.tf|th,whois.thnic.net|tl,whois.nic.tl|tm,whois.nic.tm|to,whois.tonic.to|tv,whois.nic.tv|tw,whois.twnic.net|ua,whois.ua|uk,whois.nic.uk|us,whois.nic.us|uz,whois.cctld.uz|va,whois.ripe.net|vc,whois.opensrs.net|ve,whois.nic.ve|vg,whois.adamsnames.tc|wf,whois.nic.wf|ws,whois.samoanic.ws|yt,whois.nic.yt|cc,whois.nic.cc|co,whois.nic.co|me,whois.nic.me|ba,whois.ripe.net|asia,whois.crsnic.net|ge,whois.ripe.net"

    ''' <summary>
    ''' Shared result object: the constructors set it, each extractor writes one of its fields, and
    ''' it is the payload of ReDoinfo.
    ''' </summary>
    Private DoName As DoInfo
    ''' <summary>
    ''' Lowercased WHOIS text set by DoMainIsReg. The extractors all read it, so they give
    ''' meaningful results only after that assignment.
    ''' </summary>
    Private Reply As String
    '委托事件
    Public Event ReDoinfo(ByVal Re As DoInfo)
    ''' <summary>
    ''' The domain name is appended to this query string for the cn fallback in DoMainIsReg.
    ''' GetZgsj_MyEvents then looks for a no value in the returninfo element of the answer.
    ''' </summary>
    Dim Zgsj As String = "http://api.zgsj.com/agentserver/assist/?u_name=midevia&act=domaincheck&checkTime=20140719180905&checkSum=YOUR_CHECKSUM&d_name="
    '类方法
    Public Sub New(ByVal Din As DoInfo)
        '赋值
        DoName = Din
    End Sub
    ''' <summary>
    ''' Wraps a bare name in a new DoInfo; the Suffix that GetServer looks up comes from that
    ''' object.
    ''' </summary>
    Public Sub New(ByVal Dname As String)
        DoName = New DoInfo(Dname)
    End Sub

    ''' <summary>
    ''' Sends the domain plus CRLF to port 43 and collects the reply as UTF-8 text. It returns
    ''' "ServerErr" when no server is known or the exchange throws; a read waits 10 seconds at most.
    ''' </summary>
    Private Function doWhoisQuery() As String
        '查询服务商
        Dim result As String = ""
        Dim Whserver As String
        Dim tcpClient As New TcpClient()
        tcpClient.SendTimeout = 10
        ' A read that waits longer than 10000 ms throws. The Catch turns that into ServerErr, and
        ' any text already read is dropped.
        tcpClient.ReceiveTimeout = 10000
        Whserver = GetServer()
        ' Checked before connecting, so an unknown suffix costs no network call; the client is
        ' still closed.
        If Whserver = "WhoisErr" Then
            tcpClient.Close()
            Return "ServerErr"
        End If
        Try
            ' try to make a connection on port 43 of the server
            tcpClient.Connect(Whserver, 43)
            Dim networkStream As NetworkStream = tcpClient.GetStream()
            If networkStream.CanWrite And networkStream.CanRead Then
                ' Send the message
                Dim sendBytes As [Byte]() = Encoding.UTF8.GetBytes(DoName.Dname & vbCrLf)
                networkStream.Write(sendBytes, 0, sendBytes.Length)
                ' read back the data
                Dim bytes As [Byte]() = New [Byte](tcpClient.ReceiveBufferSize) {}
                ' The array holds ReceiveBufferSize + 1 bytes because VB array bounds are
                ' inclusive, while each Read asks for ReceiveBufferSize bytes at most.
                Dim numberOfBytesRead As Integer = 0
                numberOfBytesRead = networkStream.Read(bytes, 0, tcpClient.ReceiveBufferSize)
                ' Reading goes on until the server closes the connection and Read returns 0.
                Do While (numberOfBytesRead > 0)
                    result = result + Encoding.UTF8.GetString(bytes, 0, numberOfBytesRead)
                    numberOfBytesRead = networkStream.Read(bytes, 0, tcpClient.ReceiveBufferSize)
                Loop
            Else
                ' These texts are returned as the reply. They are neither empty nor ServerErr, so
                ' DoMainIsReg runs them through the free-phrase test like a server answer.
                If Not networkStream.CanWrite Then
                    result = "Cannot write data to this stream."
                ElseIf Not networkStream.CanRead Then
                    result = "Cannot read data from this stream."
                End If
            End If
        Catch ex As Exception

            result = "ServerErr"
        End Try
        ' Reached on every path out of the Try, including after an exception, because the Catch
        ' does not rethrow.
        tcpClient.Close()
        Return result
    End Function

    Private Function GetServer()
        '获得whois服务器地址
        Dim insf As Integer = InStr(WhoisTable, "|" & DoName.Suffix & ",")
        ' InStr is 1-based and returns 0 when the key is absent.
        If insf < 1 Then
            '不存在 返回
            Return "WhoisErr"
        End If
        ' The search starts from insf plus the suffix length, which is inside the key and past its
        ' leading pipe, so the next pipe found ends the host; the appended pipe lets the last
        ' entry end too. Example: key pipe-com-comma at position 1, host abc, next pipe at 9; the
        ' search from 4 returns 9, so leng is 8.
        Dim leng As Integer = InStr((insf + Len(DoName.Suffix)), WhoisTable & "|", "|") - insf
        ' The host starts after the pipe, the suffix and the comma (insf + 2 + suffix length). Its
        ' length is leng minus those same 2 + suffix length characters, so the example gives
        ' Mid(table, 6, 3), which is abc.
        Dim Whserver As String = Mid(WhoisTable, insf + 2 + Len(DoName.Suffix), leng - 2 - Len(DoName.Suffix))
        Return Whserver
    End Function
    '查询域名状态
    Public Sub DoMainIsReg()
        '调用查询
        Reply = LCase(doWhoisQuery())
        ' An empty reply, or no server or answer (ServerErr), is reported as a timeout.
        If Reply = "" Or Reply = "servererr" Then
            DoName.IsReg = "获取超时"
        Else
            Dim Rea As Boolean
            Dim reg As Regex
            ' The patterns are lowercased to match Reply, which was lowercased above. Any one
            ' phrase found anywhere in the reply marks the domain as free.
            Dim NotReg As String = LCase("(No information found in WHOIS|no found|Invalid query or domain name not known in Dot TK Domain Registry|.nl is free|no matching record|Status: free|UNSUPPORTED EXTENSION|Not Registered|no existe|not exist in database|No match|No information available|Not Found|nothing found|referto: whois -h whois.aunic.net -p 43 -s AUNIC -T domain |No such domain|No entries|No data found|is not registered|No data was found|Referencias de Organization No Encontradas|not a registered domain|No Records Found|Sorry - no|not have an entry|domain available for registration)")
            ' Because both Reply and the pattern are lowercased, the match is in effect
            ' case-insensitive. Dots in the phrases are regex wildcards and match any character.
            reg = New Regex(NotReg)
            Rea = reg.IsMatch(Reply)
            If Rea = True Then
                DoName.IsReg = "未被注册"
                DoName.Status = "no"
                ' With Status set to no, Dostr yields the can-register text, and the date fields
                ' are not touched.
                Dostr()
            Else
                Dim getdo As GetSource
                Dim bt As Thread
                DoName.IsReg = "已被注册"
                '调用提取注册时间
                '处理返回结果
                '提取创建时间
                CreationDate()

                '过滤cn 
                If DoName.Suffix = "cn" And Len(DoName.RegTime) <= 2 Then

                    ' CreationDate runs first because its result decides this branch. FormatDate
                    ' yields either a ten-character yyyy-MM-dd or a single dash, so a length of 2
                    ' or less means no readable creation date; the cn check then goes to GetSource
                    ' on its own thread.
                    getdo = New GetSource(Zgsj & DoName.Dname)  '实例化对象 指定路径和名称
                    AddHandler getdo.MyEvents, AddressOf GetZgsj_MyEvents   '对象中的事件委托到本对象中的方法上
                    bt = New Thread(AddressOf getdo.GetAll)   '给线程赋值
                    bt.Start()   '调用Start方法启动线程
                    ' Exit Sub skips the remaining extractors and the RaiseEvent below, so in this
                    ' case only GetZgsj_MyEvents reports the result. It does so from whatever
                    ' thread GetSource raises MyEvents on, so handlers should not assume the
                    ' caller's thread.
                    Exit Sub

                End If
                '提取更新时间
                UpdatedDate()
                '提取到期时间 
                ExpirationDate()
                '提取状态
                GetStatus()
                '获得状态说明
                Dostr()
            End If
        End If
        ' Reached on every path except the cn hand-off, so in those cases the caller gets one
        ' ReDoinfo synchronously.
        RaiseEvent ReDoinfo(DoName)

    End Sub

    ''' <summary>
    ''' Overrides the WHOIS verdict with the API answer: a no returninfo element means free, and any
    ''' other text counts as registered. Status and DoStaStr are set directly, so Dostr is not used.
    ''' </summary>
    Private Sub GetZgsj_MyEvents(ByVal re As String)
        '如果返回中存在  <returninfo>no</returninfo>
        If InStr(re, "<returninfo>no</returninfo>") > 0 Then
            DoName.IsReg = "未被注册"
            DoName.Status = "no"
            DoName.DoStaStr = "可以抢注"
        Else
            DoName.IsReg = "已被注册"
            DoName.Status = "IsReg"
            DoName.DoStaStr = "不可抢注"
        End If
        RaiseEvent ReDoinfo(DoName)

    End Sub

    '提取 更新时间，创建时间，到期时间
    Private Sub UpdatedDate()
        '接受正则结果集
        Dim Dmatch As MatchCollection
        Dim Da1 As Regex
        Dim restr As String
        Dim datstr1 As String = "(updated on:|modified:|Updated Date:|changed:|last updated on)" 'updated on:
        ' Matches a label, an optional whitespace, then word, dash or dot, word, dash or dot,
        ' digits. Both day-month-year and year.month.day layouts fit, and any time part after the
        ' last digits is left out.
        restr = datstr1 & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim re As String = ""
        ' The whole pattern is lowercased so the labels match the lowercased Reply. The escapes
        ' \s, \w and \d are already lowercase and keep their meaning, but an uppercase escape
        ' added here would change meaning.
        Da1 = New Regex(LCase(restr))
        Dmatch = Da1.Matches(Reply)
        ' Each pass overwrites re, so the last match in the reply is kept.
        For i As Integer = 0 To Dmatch.Count - 1
            re = Dmatch.Item(i).Value
        Next
        If re = "" Then
            ' CDate cannot parse a dash, so FormatDate also returns a dash for a missing date.
            re = "-"
        End If
        '去除时间 内容 
        Dim LabelReg As Regex = New Regex(LCase(datstr1 & "\s"))
        ' Strips the label plus one whitespace character, leaving only the date text for CDate.
        re = LabelReg.Replace(re, "")
        '填写时间
        DoName.UpTime = FormatDate(re)
        Da1 = Nothing
    End Sub

    '创建时间
    Private Sub CreationDate()
        '接受正则结果集
        Dim Dmatch As MatchCollection
        Dim Da1 As Regex
        Dim restr As String
        ' Same steps as UpdatedDate with creation labels. Its result also controls the cn fallback
        ' in DoMainIsReg.
        Dim datstr1 As String = "(creation date:|registration date:|Created On:|domain name commencement date:|Registered:|Record created on|created:|Create Date:)" 'updated on:
        restr = datstr1 & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim re As String = ""
        Da1 = New Regex(LCase(restr))
        Dmatch = Da1.Matches(Reply)
        For i As Integer = 0 To Dmatch.Count - 1
            re = Dmatch.Item(i).Value
        Next
        If re = "" Then
            re = "-"
        End If
        '去除时间 内容 
        Dim LabelReg As Regex = New Regex(LCase(datstr1 & "\s"))
        re = LabelReg.Replace(re, "")
        '填写时间
        DoName.RegTime = FormatDate(re)
        Da1 = Nothing
    End Sub

    '过期时间
    Private Sub ExpirationDate()
        '接受正则结果集
        Dim Dmatch As MatchCollection
        Dim Da1 As Regex
        Dim restr As String
        ' Same steps as UpdatedDate with expiry labels, filling OverTime.
        Dim datstr1 As String = "(expiration date:|Expires:|expiry date:|expire:|Record expires on|paid-till:)" 'updated on:
        restr = datstr1 & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim re As String = ""
        Da1 = New Regex(LCase(restr))
        Dmatch = Da1.Matches(Reply)
        For i As Integer = 0 To Dmatch.Count - 1
            re = Dmatch.Item(i).Value
        Next
        If re = "" Then
            re = "-"
        End If
        '去除时间 内容 
        Dim LabelReg As Regex = New Regex(LCase(datstr1 & "\s"))
        re = LabelReg.Replace(re, "")
        '填写时间
        DoName.OverTime = FormatDate(re)
        Da1 = Nothing
    End Sub

    '域名状态
    Private Sub GetStatus()
        Dim Dmatch As MatchCollection
        Dim ra1 As Regex
        ' The pattern is not lowercased, but its literal is already lowercase and Reply is
        ' lowercased. \s* can cross a line break to reach the next word.
        Dim restr As String = "(status:)\s*\w+"
        Dim re As String = ""
        ra1 = New Regex(restr)
        Dmatch = ra1.Matches(Reply)
        For i As Integer = 0 To Dmatch.Count - 1
            ' Item(0) is read on each pass, so the first status in the reply wins, and only its
            ' first word is kept. With no match re stays empty, which Dostr maps to the
            ' can-register text.
            re = Dmatch.Item(0).Value
        Next
        re = LCase(re)
        re = Replace(re, "status:", "")
        re = Trim(re)
        DoName.Status = re
    End Sub

    '邮箱等
    Private Sub GetDoEmReg()
        Dim Dmatch As MatchCollection
        Dim ra1 As Regex
        Dim restr As String = "[0-9a-z\.\-]*@[0-9a-z\.\-]*"
        Dim re As String = ""
        ra1 = New Regex(restr)
        Dmatch = ra1.Matches(Reply)
        For i As Integer = 0 To Dmatch.Count - 1
            re = Dmatch.Item(0).Value
        Next
        re = LCase(re)
        re = Trim(re)
        DoName.Email = re
    End Sub

    ''' <summary>
    ''' Maps the status word to DoStaStr. pendingdelete, no and an empty status give the
    ''' can-register text; the other listed statuses give the cannot-register text; anything
    ''' unlisted gives the unknown-status text.
    ''' </summary>
    Private Sub Dostr()
        '对话说明
        Dim StaStr As String
        StaStr = "未知"
        Select Case DoName.Status
            Case "ok"
                StaStr = "不可抢注"
            Case "inactive"
                StaStr = "不可抢注"
            Case "clientdeleteprohibited"
                StaStr = "不可抢注"
            Case "serverdeleteprohibited"
                StaStr = "不可抢注"
            Case "clientupdateprohibited"
                StaStr = "不可抢注"
            Case "serverupdateprohibited"
                StaStr = "不可抢注"
            Case "pendingdelete"
                StaStr = "可以抢注"
            Case "pendingtransfer"
                StaStr = "不可抢注"
            Case "clienttransferprohibited"
                StaStr = "不可抢注"
            Case "servertransferprohibited"
                StaStr = "不可抢注"
            Case "clientrenewprohibited"
                StaStr = "不可抢注"
            Case "serverrenewprohibited"
                StaStr = "不可抢注"
            Case "clienthold"
                StaStr = "不可抢注"
            Case "serverhold"
                StaStr = "不可抢注"
            Case "pendingverification"
                StaStr = "不可抢注"
            Case "no"
                StaStr = "可以抢注"
            Case ""
                StaStr = "可以抢注"
            Case Else
                StaStr = "状态不明"
        End Select
        DoName.DoStaStr = StaStr
    End Sub
    '格式化时间
    Private Function FormatDate(ByVal theTime As String) As String
        Dim DateResult As String
        Try
            ' CDate parses with the current culture, so which date forms are accepted depends on
            ' the machine's settings; any parse failure gives a dash.
            Dim DateTimeResult As Date = CDate(theTime)
            DateResult = Format(DateTimeResult, "yyyy-MM-dd")

        Catch ex As Exception

            DateResult = "-"

        End Try

        Return DateResult
    End Function
End Class
