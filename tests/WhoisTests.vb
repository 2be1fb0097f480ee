Imports DoLib

''' <summary>
''' WHOIS lookups against the stand-in registry, and the rules they rest on.
''' </summary>
Public Class WhoisTests
    ''' <summary>
    ''' One domain instance serves the synchronous calls of every fact in this class.
    ''' </summary>
    Private Cmd As New domain

    Public Sub New()
        StartServer()
    End Sub

    ''' <summary>
    ''' Starts a lookup, waits up to ten seconds for ReDoinfo, and returns Nothing if no reply
    ''' comes.
    ''' </summary>
    Private Function Query(ByVal name As String) As DoInfo
        Dim got As DoInfo = Nothing
        Dim q As New DomainQ(name)
        AddHandler q.ReDoinfo, Sub(d) got = d
        q.DoMainIsReg()
        WaitFor(Function() got IsNot Nothing, 10)
        Return got
    End Function

    <Fact>
    Public Sub DomainQFillsRegisteredNamesWithDatesAndVerdict()
        Dim d As DoInfo = Query("London.info")
        ' A registered name in pendingdelete status gets the 可以抢注 verdict, while ok status below
        ' gets 不可抢注.
        Assert.Equal("已被注册|2001-08-01|2024-07-02|2025-08-01|pendingdelete|可以抢注", String.Join("|", d.IsReg, d.RegTime, d.UpTime, d.OverTime, d.Status, d.DoStaStr))
        d = Query("normandy.com")
        Assert.Equal("ok|不可抢注", d.Status & "|" & d.DoStaStr)
        Assert.Equal("未被注册", Query("freeword.org").IsReg)
    End Sub

    <Fact>
    Public Sub DomainQAsksZgsjAboutACnNameWithoutCreationDate()
        ' For baidu.cn the Status field holds "IsReg" rather than a WHOIS status, with the 不可抢注
        ' verdict; sina.cn has a creation date and ok status.
        Assert.Equal("已被注册|IsReg|不可抢注", String.Join("|", Query("baidu.cn").IsReg, Query("baidu.cn").Status, Query("baidu.cn").DoStaStr))
        Assert.Equal("2003-03-17|ok", Query("sina.cn").RegTime & "|" & Query("sina.cn").Status)
    End Sub

    <Fact>
    Public Sub ALookupWithoutAnAnswerIsReportedAsSuch()
        ' An unknown suffix and a lookup with no answer both end with the 获取超时 verdict instead of
        ' an exception.
        Assert.Equal("获取超时", Query("abc.zz").IsReg)
        Assert.Equal("获取超时", Query("tbilisi.ge").IsReg)
        ' DoMainInfo itself gives SuffErr for an unknown suffix and SuffNull for an empty one.
        Assert.Equal("SuffErr", Cmd.DoMainInfo("abc.zz"))
        Assert.Equal("SuffNull", Cmd.DoMainInfo("abc."))
    End Sub

    <Fact>
    Public Sub DomainReadsRepliesDatesStatusAndEmail()
        ' The leading space and trailing CrLf are trimmed before the query.
        Assert.Contains("Creation Date: 1998-04-14", Cmd.DoMainInfo(" normandy.com" & vbCrLf))
        ' DoMainIsReg joins the update, creation and expiry dates in that order, or gives "no" for
        ' a free name.
        Assert.Equal("2024-03-15|1998-04-14|2029-04-13", Cmd.DoMainIsReg("normandy.com"))
        Assert.Equal("no", Cmd.DoMainIsReg("freeword.net"))
        Assert.Equal("clientupdateprohibited", Cmd.GetStatus("battle.net"))
        Assert.Equal("abuse@registrar.example", Cmd.GetWhoisServer2("normandy.com"))
        Assert.Equal("dnsadmin@baidu.example", Cmd.GetWhoisServer2("baidu.cn"))
        ' The www prefix is queried as given, so the reply is a no-match.
        Assert.Contains("No match for ""WWW.NORMANDY.COM""", Cmd.DoMainInfo("www.normandy.com"))
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.2"), 43)
        l.Start()
        l.BeginAcceptTcpClient(Sub(ar)
                                   Dim c As Net.Sockets.TcpClient = l.EndAcceptTcpClient(ar)
                                   ' The query is read and discarded before the answer is written.
                                   c.GetStream().Read(New Byte(99) {}, 0, 100)
                                   c.GetStream().Write(System.Text.Encoding.UTF8.GetBytes("Status: ok" & vbCrLf), 0, 12)
                                   c.Close()
                               End Sub, Nothing)
        Assert.Equal("Status: ok" & vbCrLf, Cmd.doWhoisQuery("short.com", "127.0.0.2"))
        l.Stop()
    End Sub

    <Fact>
    Public Sub RulesExpandGroupsExplainAndListSuffixes()
        ' ChgStr lowercases, drops the spaces inside a group and joins the groups with "|"; blank
        ' input gives "!Input".
        Assert.Equal("a,b|c", Cmd.ChgStr("[A, B][c]"))
        Assert.Equal("!Input", Cmd.ChgStr("  "))
        ' Buildlist forms the cross product of the groups in order, each name led by "|", so 2×2
        ' gives four names; text without brackets stays one name.
        Assert.Equal("|ac|ad|bc|bd", Cmd.Buildlist("[a,b][c,d]"))
        Assert.Equal("|x.com", Cmd.Buildlist("x.com"))
        Assert.Equal("中国", Cmd.DoExplainD("cn"))
        Assert.Equal("暂无说明", Cmd.DoExplainD("zz"))
        ' SuffStr starts with the common suffixes, and museum is not among them.
        Assert.StartsWith("|com|cn|net|org|edu", Cmd.SuffStr())
        Assert.DoesNotContain("|museum", Cmd.SuffStr())
    End Sub

    <Fact>
    Public Sub RuleDothLooksUpEveryNameOfARule()
        Dim got As New List(Of String)
        Dim over As Boolean = False
        ' The middle group is "o" or one of ten digits (hell9.com among them), so the rule gives
        ' 11 names.
        Dim r As New RuleDoth("[hell][o,数字][.com]")
        AddHandler r.ReturnDo, Sub(d)
                                   SyncLock got
                                       got.Add(d.Dname & "|" & d.IsReg)
                                   End SyncLock
                               End Sub
        ' "#RunOver#" arrives before AllRun returns, and the lookups finish later, hence the wait.
        AddHandler r.MyEvent, Sub(t, n) over = (t = "#RunOver#")
        r._AppIsRun = True
        r._RulePause = False
        r.AllRun()
        Assert.True(over)
        Assert.True(WaitFor(Function() got.Count = 11))
        Assert.Contains("hello.com|已被注册", got)
        Assert.Contains("hell9.com|未被注册", got)
    End Sub

    <Fact>
    Public Sub SingleDomainLines()
        Dim got As New List(Of String)
        ' The handler is attached before the act so each method's event is caught.
        Dim run = Sub(s As SingleDomain, act As Action)
                      AddHandler s.MyEvent, Sub(re) got.Add(re)
                      act()
                  End Sub
        Dim a As New SingleDomain("normandy.com|x")
        run(a, AddressOf a.PickDomain)
        Dim b As New SingleDomain(" normandy.com" & vbCrLf)
        run(b, AddressOf b.TsoDomain)
        Dim c As New SingleDomain("freeword.com")
        run(c, AddressOf c.TsoDomain)
        Dim e As New SingleDomain("london.info")
        run(e, AddressOf e.TroDomain)
        Dim f As New SingleDomain("battle.net")
        run(f, AddressOf f.GetStatus)
        ' Five calls give four entries, since TsoDomain on the free name freeword.com raises
        ' nothing.
        Assert.Equal(New String() {"normandy.com|已被注册|x", "normandy.com|已被注册|1998年04月14日|2024年03月15日|2029年04月13日",
                     "london.info|2001年08月01日|2025年08月01日|2024年07月09日 凌晨：02:00:00|pendingdelete|立即执行", "battle.net|clientupdateprohibited"}, got)
    End Sub

    <Fact>
    Public Sub RushCheckDropsNamesThatCannotBeBackordered()
        Dim got As New List(Of String)
        ' Run loops on its own thread until _IsRun is cleared, which Finally does so the thread
        ' ends even if the wait fails.
        Dim r As New RushCheck(New Collections.ArrayList From {"normandy.com", "london.info", "zzfree.com"})
        AddHandler r.MyReturn, Sub(s)
                                   SyncLock got
                                       got.Add(s)
                                   End SyncLock
                               End Sub
        Dim t As New Threading.Thread(AddressOf r.Run)
        t.Start()
        Try
            ' Each name gets one message: dropped from the list, queued or request sent.
            Assert.True(WaitFor(Function() got.Contains("normandy.com 无法抢注，已退出查询列表") And got.Contains("london.info 正在进行域名抢注排队。") And got.Contains("zzfree.com 正在发送抢注请求。")))
        Finally
            r._IsRun = False
        End Try
    End Sub
End Class
