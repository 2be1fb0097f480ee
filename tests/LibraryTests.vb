Imports DoLib

''' <summary>
''' DoLib's other public classes, called as a caller would, against the stand-in server.
''' </summary>
Public Class LibraryTests
    ''' <summary>
    ''' Each instance gets its own folder under the temp path, named by the current tick count, so
    ''' files written by one fact never meet another's; xUnit builds a new instance for every fact,
    ''' so the constructor runs once per fact.
    ''' </summary>
    Private Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "lib" & Now.Ticks)

    Public Sub New()
        ' Only the first call in the process starts the server; later calls find the flag set
        ' under the lock and return at once.
        StartServer()
        IO.Directory.CreateDirectory(Dir)
    End Sub

    <Fact>
    Public Sub TextGetStrLQueriesOnlyTheLinesItsFiltersPass()
        Dim file As String = Dir & "/names.txt"
        ' Of these nine lines only Hello.COM and qwert.com are expected back, the first
        ' lowercased; the rest are each expected to be rejected for a three-letter name, digits,
        ' another suffix, a hyphen, no dot or an empty name before the dot.
        IO.File.WriteAllLines(file, New String() {"[list]", "Hello.COM", "abc.com", "12345.com", "abcde.net", "ab-de.com", "nodot", ".abcde", "qwert.com"})
        Dim got As New List(Of String)
        Dim over As String = Nothing
        Dim t As New Text(file)
        ' _StrTyp, _StrSuff and _ThSleep are the settings GetStrL reads, so they must be set
        ' before it is called.
        t._StrTyp = 2
        t._StrSuff = "com"
        t._ThSleep = 0
        ' Results are awaited with WaitFor below and may arrive after GetStrL has returned, so
        ' additions to the shared list are locked.
        AddHandler t.ReturnDo, Sub(d)
                                   SyncLock got
                                       got.Add(d.Dname & "|" & d.IsReg)
                                   End SyncLock
                               End Sub
        AddHandler t.MyEvent, Sub(k, v) over = k
        t.GetStrL()
        ' RunOver is raised before GetStrL returns, while the lookups it started may still be
        ' pending, which is why the count is waited for next.
        Assert.Equal("RunOver", over)
        Assert.True(WaitFor(Function() got.Count = 2))
        ' Ordering the results makes the comparison independent of which lookup finishes first.
        Assert.Equal(New String() {"hello.com|已被注册", "qwert.com|未被注册"}, got.OrderBy(Function(s) s))
        ' The empty appends before and after GetByL would throw an IOException if the file were
        ' still held open exclusively.
        IO.File.AppendAllText(file, "")
        t.GetByL()
        IO.File.AppendAllText(file, "")
    End Sub

    <Fact>
    Public Sub TextWritesAndReadsFiles()
        ' The path uses backslashes and a folder that does not exist yet; GetFiles on Dir & "/sub"
        ' finding "out" below shows WriteFile made the folder and treated the backslashes as
        ' separators.
        Dim file As String = Dir & "\sub\out.txt"
        Dim w As New Text(file, "one")
        w.WriteFile()
        Dim a As New Text(file, "two")
        ' The constructor only stores the value and does not touch the file.
        Assert.Equal("two", a._FileValue)
        a.WriteFile()
        Dim got As String = ""
        Dim r As New Text(file)
        AddHandler r.MyEvent, Sub(k, v) got = v
        r.GetStr()
        ' WriteFile appends the value plus a line feed, so the two writes give "one", LF, "two",
        ' LF rather than overwriting each other.
        Assert.Equal("one" & vbLf & "two" & vbLf, got)
        Dim folder As New Text(Dir & "/sub")
        AddHandler folder.MyEvent, Sub(k, v) got = v
        folder.GetFiles()
        ' GetFiles reports each name without its extension, led by a bar and followed by a
        ' comma-led field.
        Assert.StartsWith("|out,", got)
        Dim c As New Text(Dir & "/none/new.txt", "x")
        AddHandler c.MyEvent, Sub(k, v) got = k & ":" & v
        ' CreatFile does not make the missing "none" folder; it reports "Err" under its own name
        ' through MyEvent instead of throwing.
        c.CreatFile()
        Assert.Equal("CreatFile:Err", got)
        Dim cwd As String = Environment.CurrentDirectory
        ' The relative path resolves against the current directory, which is changed here and
        ' restored in Finally so later facts are unaffected.
        Environment.CurrentDirectory = Dir
        Try
            Call New Text("rel\x.txt", "r").WriteFile()
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        Assert.True(IO.File.Exists(Dir & "/rel/x.txt"))
    End Sub

    <Fact>
    Public Sub MyDesRoundTripsAndFileToListReadsLabels()
        ' Two separate instances round-trip text that holds a space and non-ASCII characters.
        Assert.Equal("abc 中文", New MyDes("", "").decrypt(New MyDes("abc 中文", "").encrypt()))
        Dim file As String = Dir & "/Age.dll"
        ' Settings are "label≡value" lines; the third line has no separator and is expected to be
        ' skipped, so FileToList raises two entries.
        Dim des As New MyDes("VipRule_name≡名" & vbCrLf & "DoReg_Page≡http://reg.example/?d=" & vbCrLf & "note", file)
        des.WriteStr()
        Dim got As New List(Of String)
        Dim l As New FileToList(file)
        AddHandler l.MyReturn, Sub(k, v) got.Add(k & "=" & v)
        ' GetList may raise MyReturn after it returns, hence the wait.
        l.GetList()
        Assert.True(WaitFor(Function() got.Count = 2))
        Assert.Equal(New String() {"VipRule_name=名", "DoReg_Page=http://reg.example/?d="}, got)
        ' Given a label, GetLab raises only that label's value.
        Dim one As New FileToList(file, "DoReg_Page")
        AddHandler one.MyReturn, Sub(k, v) got.Add(k & ":" & v)
        one.GetLab()
        Assert.Equal("DoReg_Page:http://reg.example/?d=", got.Last())
        ' Writing into a folder that does not exist yields "SaveErr" through ReturnStr instead of
        ' an exception.
        Dim bad As New MyDes("x", Dir & "/none/Age.dll")
        AddHandler bad.ReturnStr, Sub(re) got.Add(re)
        bad.WriteStr()
        Assert.Equal("SaveErr", got.Last())
    End Sub

    <Fact>
    Public Sub CSysXMLCreatesInsertsDeletesEditsAndReadsItsFile()
        Dim x As New CSysXML(Dir & "/set.xml", "str_name")
        Assert.False(x.XML_Create())
        Assert.True(x.XML_Insert("Root", "item", "id", "1", "a"))
        Assert.True(x.XML_Insert("Root", "item", "id", "2", ""))
        ' The XPath with an attribute test places a str_name child under the item whose id is 2.
        Assert.True(x.XML_Insert("Root/item[@id='2']", "str_name", "", "", "ABC"))
        Assert.True(x.XML_delete("1"))
        Assert.True(x.XML_Edit("2"))
        Dim got As String = ""
        AddHandler x.MyEvents, Sub(s) got = s
        ' After XML_Edit on id 2, the last text GetXmlByLine raises is "CBA", the reverse of the
        ' "ABC" inserted above.
        x.GetXmlByLine()
        Assert.Equal("CBA", got)
        Assert.DoesNotContain("id=""1""", IO.File.ReadAllText(Dir & "/set.xml"))
        ' The timer closes every open form each 100 ms so that any window GetElement shows does
        ' not block the call.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form).ToList().ForEach(Sub(f) f.Close())
        t.Start()
        Try
            ' A missing "note" element gives "$" on the first call and an empty string on the
            ' second, so repeated calls do not return the same thing.
            Assert.Equal("$", x.GetElement("item", "note"))
            Assert.Equal("", x.GetElement("item", "note"))
        Finally
            t.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub HttpClassesReadTheStandInServer()
        Dim zgsj As String = "http://api.zgsj.com/agentserver/assist/"
        Dim got As New List(Of String)
        Dim h As New HttpPostGet("reg", zgsj, "d_name=hello.com")
        AddHandler h.MyEvents, Sub(lab, re) got.Add(lab & ":" & re)
        h.GetHttp()
        Dim p As New HttpPostGet("vip", "http://vip.registrar.example/login.asp", "userid=u&password=p")
        AddHandler p.MyEvents, Sub(lab, re) got.Add(lab & ":" & re)
        ' PostHttp and NewPostHttp raise MyEvents before they return, since the list is checked
        ' with no wait.
        p.PostHttp()
        p.NewPostHttp()
        Assert.Equal(New String() {"reg:<returninfo>yes</returninfo>", "vip:NO", "vip:NO"}, got)
        Dim v As New GetSource("http://vip.registrar.example/login.asp", "userid=u&password=p")
        ' Three calls in one expression check that postData gives the same reply on repeated use
        ' of one GetSource.
        Assert.Equal(New String() {"NO", "NO", "NO"}, New String() {v.postData(), v.postData(), v.postData()})
        Dim s As New GetSource(zgsj & "?d_name=free.com")
        Assert.Equal("<returninfo>no</returninfo>", s.GetHTML())
        ' GetLabel returns the text between the two markers with a leading comma.
        Assert.Equal(",no", s.GetLabel(s.GetHTML(), "<returninfo>", "</returninfo>"))
        Assert.Equal("<returninfo>yes</returninfo>", New GetHtml().GetHTML(zgsj & "?d_name=hello.com", "utf-8"))
        ' An unknown path yields a string starting "ERROR! " instead of an exception.
        Assert.StartsWith("ERROR! ", New GetHtml().GetHTML("http://api.zgsj.com/none", "utf-8"))
        Dim o As New GetDoOtr(zgsj & "?d_name=free.com")
        AddHandler o.ReturnStr, Sub(re) got.Add(re)
        ' getHtml raises ReturnStr later, so its reply is waited for as the fourth entry.
        o.getHtml()
        Assert.True(WaitFor(Function() got.Count = 4))
        Assert.Equal("<returninfo>no</returninfo>", got(3))
    End Sub

    <Fact>
    Public Sub DownLoadSavesTheFileOnce()
        Dim got As New List(Of String)
        Dim d As New DownLoad("http://registrar.example/api/DomainIsreg.asp?Dname=hello.com", Dir, "reply.txt")
        AddHandler d.DownPro, Sub(f, stag, size, rec, pv) got.Add(f & "|" & stag & "|" & size)
        d.DownStar()
        ' DownPro reports file name, stage and a third field; the finished download reports
        ' "Downed" with 1.
        Assert.True(WaitFor(Function() got.Contains("reply.txt|Downed|1")))
        Assert.Equal("<returninfo>yes</returninfo>", IO.File.ReadAllText(Dir & "/reply.txt"))
        Dim again As New DownLoad("http://registrar.example/api/DomainIsreg.asp?Dname=hello.com", Dir, "reply.txt")
        AddHandler again.DownPro, Sub(f, stag, size, rec, pv) got.Add(f & "|" & stag & "|" & size)
        ' A second DownLoad into the same file reports "Downed" with 2 before DownStar returns,
        ' with no wait needed.
        again.DownStar()
        Assert.Equal("reply.txt|Downed|2", got.Last())
    End Sub

    <Fact>
    Public Sub MyApiAsksTheRegistrarAndAPurchaseIsUnpaid()
        Dim got As New List(Of String)
        Dim a As New MyApi("hello.com", "u", "p", "d")
        AddHandler a.MyReturn, Sub(re) got.Add(re)
        ' DoisReg raises the raw reply; DoToReg on a free name raises "unpaid".
        a.DoisReg()
        Assert.True(WaitFor(Function() got.Count = 1))
        Dim b As New MyApi("free.com", "u", "p", "d")
        AddHandler b.MyReturn, Sub(re) got.Add(re)
        b.DoToReg()
        Assert.True(WaitFor(Function() got.Count = 2))
        Assert.Equal(New String() {"<returninfo>yes</returninfo>", "unpaid"}, got)
    End Sub

    <Fact>
    Public Sub MyReplaceKeepsValidNamesOnce()
        Dim got As New List(Of String)
        ' Names are split on spaces; only abc.com, once, and go.tv.cn are expected to be kept,
        ' while Bad_name.com, x.cn and -a.com are dropped.
        Dim r As New MyReplace("abc.com Bad_name.com x.cn abc.com -a.com go.tv.cn")
        AddHandler r.ReturnStr, Sub(s) got.Add(s)
        AddHandler r.ReturnList, Sub(l) got.Add(String.Join(",", l))
        ' ReplaceC_Str raises each kept name and then "#RunOver#"; ReplaceC_List raises the whole
        ' list once.
        r.ReplaceC_Str()
        r.ReplaceC_List()
        Assert.Equal(New String() {"abc.com", "go.tv.cn", "#RunOver#", "abc.com,go.tv.cn"}, got)
    End Sub

    <Fact>
    Public Sub SleepOpenUrlAndColumnSorter()
        Dim slept As Integer = 0
        Dim s As New Sleep(30)
        AddHandler s.RunOver, Sub(t) slept = t
        ' Run raises RunOver with the same number Sleep was given, before it returns.
        s.Run()
        Assert.Equal(30, slept)
        ' OpenUrl is handed an executable script, so opening it runs the script and the touched
        ' file proves the launch; chmod ties this to Unix.
        IO.File.WriteAllText(Dir & "/page", "#!/bin/sh" & vbLf & "touch " & Dir & "/opened" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Dir & "/page").WaitForExit()
        Call New OpenUrl(Dir & "/page").p()
        Assert.True(WaitFor(Function() IO.File.Exists(Dir & "/opened"), 5))
        Dim sorter As New ListViewColumnSorter()
        sorter.SortColumn = 1
        sorter.Order = SortOrder.Descending
        ' Ignoring case, "a" sorts before "B", and Descending flips that, so Compare is below
        ' zero; an ordinal comparison ("B" is 66, "a" is 97) would give the opposite sign.
        Assert.True(sorter.Compare(New ListViewItem(New String() {"1", "B"}), New ListViewItem(New String() {"2", "a"})) < 0)
    End Sub
End Class
