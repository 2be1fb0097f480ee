''' <summary>
''' Chinese words to pinyin names through CnLib.Dll and the OLE DB stand-in (needs the GBK locale).
''' </summary>
Public Class PinyinTests
    Public Sub New()
        StartServer()
    End Sub

    <Fact>
    Public Sub LatinaGivesEveryReadingOfAWordWithEachSuffix()
        Dim got As New List(Of String)
        ' Each word is tried with each comma-separated suffix; a character with two readings gives
        ' one name per reading, so 长安 times two suffixes gives four names.
        Dim l As New DoLib.Latina("长安", ".com,.net")
        AddHandler l.Settle, Sub(d)
                                 SyncLock got
                                     got.Add(d.Dname & "|" & d.IsReg & "|" & d.Beian)
                                 End SyncLock
                             End Sub
        ' _AppIsRun and _RulePause are set before Getlist; results come through Settle from other
        ' threads, so the list is locked and waited for.
        l._AppIsRun = True
        l._RulePause = False
        l.Getlist()
        Assert.True(WaitFor(Function() got.Count = 4))
        Assert.Equal(New String() {"changan.com|已被注册|长安", "changan.net|未被注册|长安", "zhangan.com|未被注册|长安", "zhangan.net|未被注册|长安"}, got.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub LaDingRaisesEachNameThenRunOverAndKeepsACharacterNotInTheTable()
        Dim got As New List(Of String)
        ' LaDing takes a "|"-separated suffix list; a character missing from the table is kept as
        ' it is (亍) and Latin words pass through unchanged.
        Dim l As New DoLib.LaDing("北京 亍安 ab", "com|cn")
        AddHandler l.Settle, Sub(s, d) got.Add(s & ">" & d)
        l.Getlist()
        Assert.Equal(New String() {"北京>beijing.com", "北京>beijing.cn", "亍安>亍an.com", "亍安>亍an.cn", "ab>ab.com", "ab>ab.cn", "#RunOver#>#RunOver#"}, got)
        got.Clear()
        Dim f As New DoLib.LaDing("ab", "com")
        AddHandler f.Settle, Sub(s, d)
                                 got.Add(s & ">" & d)
                                 ' When the handler throws, LaDing stops and raises "#RunOver#"
                                 ' with the exception's message in place of a name.
                                 If s <> "#RunOver#" Then Throw New InvalidOperationException("full")
                             End Sub
        f.Getlist()
        Assert.Equal(New String() {"ab>ab.com", "#RunOver#>full"}, got)
    End Sub

    <Fact>
    Public Sub WordsOfMoreThanFourChineseCharactersAreDropped()
        ' The seven-character word is dropped, and each remaining word is returned led by a CrLf.
        Assert.Equal(vbCrLf & "长安" & vbCrLf & "hello", New DoLib.Latina("中华人民共和国 长安 hello").GetStr())
    End Sub
End Class
