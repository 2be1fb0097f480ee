' Splits free text into candidate words, turns each into ASCII domain labels and queues a
' registration lookup for every label and suffix, reporting results through the Settle event;
' ListViewColumnSorter separately orders list view rows by one column's text. OrderRemove cuts the
' input at characters outside the allowed set, trims hyphens and drops duplicates, and both GetStr
' and Getlist start from its list. Getlist maps accented and Cyrillic letters to Latin with
' replaceRoman, expands Chinese characters into every pinyin combination through RepTxt and a Jet
' OLE DB table, filters by length and pairs each label with every suffix. LatinaInDomain queues a
' DomainQ on the thread pool and stamps each returned DoInfo with its source word before Latina
' re-raises it as Settle.
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Threading
Imports System.Windows.Forms
Public Class Latina
    ''' <summary>
    ''' 待查处理的域名
    ''' </summary>
    ''' <remarks></remarks>
    Dim InputStr As String = ""
    ''' <summary>
    ''' 选择加的后缀
    ''' </summary>
    ''' <remarks></remarks>
    Dim SelSuff As String = ""
    ''' <summary>
    ''' 处理到的条数 
    ''' </summary>
    ''' <remarks></remarks>
    Dim AllDoNums As Double = 1
    ''' <summary>
    ''' 控制程序线程是否继续运行
    ''' </summary>
    ''' <remarks></remarks>
    Dim AppIsRun As Boolean = False
    ''' <summary>
    ''' Defaults to True, and while it is True Getlist sleeps one second per word and skips it, so
    ''' nothing is queued until a caller sets _RulePause to False.
    ''' </summary>
    Dim rulePause As Boolean = True
    ''' <summary>
    ''' Built by splitting SelSuff on commas; Getlist skips empty entries, so an empty SelSuff
    ''' yields one empty entry and no lookups at all.
    ''' </summary>
    Dim SuffArr As Array
    ''' <summary>
    ''' Accumulates the special letters that ReplaceNoStr keeps as word characters; it must list the
    ''' same characters that replaceRoman later maps to Latin, or those letters become separators
    ''' instead.
    ''' </summary>
    Dim AllSp
    ''' <summary>
    ''' Points the Jet OLE DB provider at the CnLib.Dll file in the application startup folder,
    ''' which RepTxt opens for each word it expands.
    ''' </summary>
    Dim ConnStr As String
    Dim Conn As OleDbConnection
    ''' <summary>
    ''' A label is accepted when MinLen &lt;= length &lt; MaxLen, so the defaults allow lengths 2
    ''' through 15.
    ''' </summary>
    Dim MinLen As Integer = 2
    Dim MaxLen As Integer = 16
    ''' <summary>
    ''' Raised once per finished lookup, carrying the DoInfo returned through LatinaInDomain; since
    ''' the work is queued on the thread pool, handlers may run off the thread that called Getlist.
    ''' </summary>
    Public Event Settle(ByVal D As DoInfo)
    ''' <summary>
    ''' Getlist checks this before each word and returns as soon as it is False, so it must be set
    ''' True before Getlist is called and can be cleared to stop a running pass.
    ''' </summary>
    Public Property _AppIsRun() As Boolean
        Get
            Return AppIsRun
        End Get
        Set(ByVal value As Boolean)
            AppIsRun = value
        End Set
    End Property
    Public Property _RulePause() As Boolean
        Get
            Return rulePause
        End Get
        Set(ByVal value As Boolean)
            rulePause = value
        End Set
    End Property
    Public Property _Minlen() As Integer
        Get
            Return MinLen
        End Get
        Set(ByVal value As Integer)
            MinLen = value
        End Set
    End Property
    Public Property _MaxLen() As Integer
        Get
            Return MaxLen
        End Get
        Set(ByVal value As Integer)
            MaxLen = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves InputStr and SelSuff empty, so GetStr returns "" and Getlist queues nothing until the
    ''' fields are set some other way.
    ''' </summary>
    Public Sub New()
        ' Split of an empty string gives a single empty entry, which Getlist skips.
        SuffArr = Split(SelSuff, ",")
        AllSp = "àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫ"
        AllSp = AllSp + "ɓƀḃб"
        AllSp = AllSp + "çćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿ"
        AllSp = AllSp + "ḍďđɖɗḋḑd̂дђџ"
        AllSp = AllSp + "èéêëēĕėęěẹẽеӗёєэѣ"
        AllSp = AllSp + "ƒḟf̀фѳ"
        AllSp = AllSp + "g̃ĝğġģɠǥǧǵ̀g̀гѓғҕґ"
        AllSp = AllSp + "ĥħȟḫḥḩһх"
        AllSp = AllSp + "iìíîïĩīĭįǐɨịıӣиӥйїі"
        AllSp = AllSp + "ĵǰɉj́ј"
        AllSp = AllSp + "ķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќ"
        AllSp = AllSp + "ĺļľłl̂лљӆ"
        AllSp = AllSp + "ḿṁм"
        AllSp = AllSp + "ñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈ"
        AllSp = AllSp + "òóôõöọ̈ōŏőơǫọоӧөӫҩ"
        AllSp = AllSp + "ƥṗṕпҧр"
        AllSp = AllSp + "ԛ"
        AllSp = AllSp + "ŕŗřrɽ"
        AllSp = AllSp + "śŝşšșṡṣs̀сҫшщ"
        AllSp = AllSp + "ṭţťŧƭʈțṫt̀ẗтԏҭ"
        AllSp = AllSp + "ùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұю"
        AllSp = AllSp + "в"
        AllSp = AllSp + "ŵẁẃẅԝ"
        AllSp = AllSp + "ẋҳ"
        AllSp = AllSp + "ýŷÿƴỳỹȳыӹѵ"
        AllSp = AllSp + "źżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕ"
        AllSp = AllSp + "æӕ"
        AllSp = AllSp + "ß"
        AllSp = AllSp + "þ"
        AllSp = AllSp + "ĳ"
        AllSp = AllSp + "Ю"
        AllSp = AllSp + "œ"
        ConnStr = "provider=microsoft.jet.oledb.4.0;data source=" & Application.StartupPath & "\CnLib.Dll"
    End Sub
    ''' <summary>
    ''' 初始化对象值
    ''' </summary>
    ''' <param name="str">待查处理的域名</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal str As String)
        SuffArr = Split(SelSuff, ",")
        AllSp = "àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫ"
        AllSp = AllSp + "ɓƀḃб"
        AllSp = AllSp + "çćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿ"
        AllSp = AllSp + "ḍďđɖɗḋḑd̂дђџ"
        AllSp = AllSp + "èéêëēĕėęěẹẽеӗёєэѣ"
        AllSp = AllSp + "ƒḟf̀фѳ"
        AllSp = AllSp + "g̃ĝğġģɠǥǧǵ̀g̀гѓғҕґ"
        AllSp = AllSp + "ĥħȟḫḥḩһх"
        AllSp = AllSp + "iìíîïĩīĭįǐɨịıӣиӥйїі"
        AllSp = AllSp + "ĵǰɉj́ј"
        AllSp = AllSp + "ķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќ"
        AllSp = AllSp + "ĺļľłl̂лљӆ"
        AllSp = AllSp + "ḿṁм"
        AllSp = AllSp + "ñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈ"
        AllSp = AllSp + "òóôõöọ̈ōŏőơǫọоӧөӫҩ"
        AllSp = AllSp + "ƥṗṕпҧр"
        AllSp = AllSp + "ԛ"
        AllSp = AllSp + "ŕŗřrɽ"
        AllSp = AllSp + "śŝşšșṡṣs̀сҫшщ"
        AllSp = AllSp + "ṭţťŧƭʈțṫt̀ẗтԏҭ"
        AllSp = AllSp + "ùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұю"
        AllSp = AllSp + "в"
        AllSp = AllSp + "ŵẁẃẅԝ"
        AllSp = AllSp + "ẋҳ"
        AllSp = AllSp + "ýŷÿƴỳỹȳыӹѵ"
        AllSp = AllSp + "źżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕ"
        AllSp = AllSp + "æӕ"
        AllSp = AllSp + "ß"
        AllSp = AllSp + "þ"
        AllSp = AllSp + "ĳ"
        AllSp = AllSp + "Ю"
        AllSp = AllSp + "œ"
        ConnStr = "provider=microsoft.jet.oledb.4.0;data source=" & Application.StartupPath & "\CnLib.Dll"
        InputStr = str
    End Sub
    ''' <summary>
    ''' 初始化对象值
    ''' </summary>
    ''' <param name="str">待查处理的域名</param>
    ''' <param name="suff">选择加后缀的域名</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal str As String, ByVal suff As String)
        ' Sets the same state as the other constructors, then also takes the suffix list, which is
        ' the only path here that gives Getlist suffixes to pair with labels.
        SuffArr = Split(SelSuff, ",")
        AllSp = "àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫ"
        AllSp = AllSp + "ɓƀḃб"
        AllSp = AllSp + "çćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿ"
        AllSp = AllSp + "ḍďđɖɗḋḑd̂дђџ"
        AllSp = AllSp + "èéêëēĕėęěẹẽеӗёєэѣ"
        AllSp = AllSp + "ƒḟf̀фѳ"
        AllSp = AllSp + "g̃ĝğġģɠǥǧǵ̀g̀гѓғҕґ"
        AllSp = AllSp + "ĥħȟḫḥḩһх"
        AllSp = AllSp + "iìíîïĩīĭįǐɨịıӣиӥйїі"
        AllSp = AllSp + "ĵǰɉj́ј"
        AllSp = AllSp + "ķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќ"
        AllSp = AllSp + "ĺļľłl̂лљӆ"
        AllSp = AllSp + "ḿṁм"
        AllSp = AllSp + "ñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈ"
        AllSp = AllSp + "òóôõöọ̈ōŏőơǫọоӧөӫҩ"
        AllSp = AllSp + "ƥṗṕпҧр"
        AllSp = AllSp + "ԛ"
        AllSp = AllSp + "ŕŗřrɽ"
        AllSp = AllSp + "śŝşšșṡṣs̀сҫшщ"
        AllSp = AllSp + "ṭţťŧƭʈțṫt̀ẗтԏҭ"
        AllSp = AllSp + "ùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұю"
        AllSp = AllSp + "в"
        AllSp = AllSp + "ŵẁẃẅԝ"
        AllSp = AllSp + "ẋҳ"
        AllSp = AllSp + "ýŷÿƴỳỹȳыӹѵ"
        AllSp = AllSp + "źżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕ"
        AllSp = AllSp + "æӕ"
        AllSp = AllSp + "ß"
        AllSp = AllSp + "þ"
        AllSp = AllSp + "ĳ"
        AllSp = AllSp + "Ю"
        AllSp = AllSp + "œ"
        ConnStr = "provider=microsoft.jet.oledb.4.0;data source=" & Application.StartupPath & "\CnLib.Dll"
        InputStr = str
        ' Suffixes are lowercased and must be comma-separated, for example ".com,.net"; they are
        ' appended to labels verbatim, so any dot has to be part of each entry.
        SelSuff = LCase(suff)
        ' Rebuilt here because SuffArr was first split from SelSuff before it held the caller's
        ' value.
        SuffArr = Split(SelSuff, ",")
    End Sub
    ''' <summary>
    ''' 简单处理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SelStr()
    End Sub

    ''' <summary>
    ''' Treats a string as Chinese when, after Latin mapping, its byte-style length from
    ''' CharacterLen exceeds its character count, meaning at least one character has a negative Asc
    ''' code.
    ''' </summary>
    Private Function IsCN(ByVal str As String) As Boolean
        str = replaceRoman(str)
        If CharacterLen(str) = Len(str) Then
            IsCN = False
        Else
            IsCN = True
        End If
    End Function

    ''' <summary>
    ''' Counts each character once and adds one more for each character whose Asc value is negative,
    ''' as Asc gives for double-byte characters under a DBCS system code page; "ab" gives 2 either
    ''' way.
    ''' </summary>
    Private Function CharacterLen(ByVal s_str As String) As Integer

        Dim i_len As Integer, i_lenB As Integer
        Dim i As Integer

        i_len = Len(s_str)
        For i = 1 To i_len
            If Asc(Mid(s_str, i, 1)) < 0 Then
                i_lenB = i_lenB + 1
            End If
        Next

        CharacterLen = i_len + i_lenB

    End Function
    ''' <summary>
    ''' 替换出所有的可能组合
    ''' </summary>
    ''' <param name="str">待替换的字符串</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RepTxt(ByVal str) As Object
        ' Builds the pinyin spellings of up to the first 100 characters, one query per character
        ' against the CnStr table, combining results with chongzuPY as it goes.
        Conn = New OleDbConnection(ConnStr)
        Conn.Open()
        Dim Sqlstr As String
        Dim i As Integer
        Dim c As String
        Dim r As OleDbDataReader
        Dim PyStr As String = ""
        For i = 1 To 100
            If Len(str) < i Then Exit For
            c = Mid(str, i, 1)
            Sqlstr = "select pinyin from CnStr where CnChar=?"
            ' Any failure for one character is swallowed, which leaves PyStr unchanged so that
            ' character adds nothing to the combinations.
            Try
                Dim cmd As New OleDbCommand(Sqlstr, Conn)
                cmd.Parameters.AddWithValue("@CnChar", c)
                r = cmd.ExecuteReader
                If r.Read Then
                    ' The stored pinyin is passed whole to chongzuPY, which skips the first entry
                    ' after splitting on "|", so rows are read as a "|"-prefixed list of
                    ' alternatives.
                    PyStr = chongzuPY(PyStr, r.Item(0))
                Else
                    ' A character with no row, such as a Latin letter in a mixed word, is carried
                    ' through as its own one-option list.
                    PyStr = chongzuPY(PyStr, "|" & c)
                End If
                r.Close()
                r = Nothing
            Catch ex As Exception

            End Try
        Next
        Conn.Close()
        Dim PY
        ' ReplaceC removes repeated spellings but rejoins with a leading "|", so its empty first
        ' entry produces "||", which the loop below collapses; for "|a|b|a" the result is "|a|b".
        PY = ReplaceC(PyStr)
        Do While InStr(PY, "||") <> 0
            PY = Replace(PY, "||", "|")
        Loop
        RepTxt = PY
    End Function
    ''' <summary>
    ''' 解析拼音重组字符串
    ''' </summary>
    ''' <param name="str1">已处理的拼音</param>
    ''' <param name="str2">待处理的拼音</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chongzuPY(ByVal str1, ByVal str2)
        ' Forms every pairing of the accumulated spellings with the next character's options;
        ' "|zhong|chong" combined with "|guo" gives "|zhongguo|chongguo".
        Dim ARR1, ARR2 As Array
        Dim arrstr As String = ""
        ' The first character has nothing to combine with, so its option list is returned as it
        ' stands.
        If str1 = "" Then
            chongzuPY = str2
        Else
            ARR1 = Split(str1, "|")
            ARR2 = Split(str2, "|")
            ' Index 0 is skipped in both arrays because each list starts with "|" and splits to an
            ' empty first element.
            For i = 1 To UBound(ARR1)
                For i2 = 1 To UBound(ARR2)
                    arrstr = arrstr & "|" & ARR1(i) & ARR2(i2)
                Next
            Next
            chongzuPY = arrstr
        End If
    End Function

    ''' <summary>
    ''' 标点符号等非域名字符变空格
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplaceNoStr(ByVal str As String)
        Dim NewStr As String = LCase(str)
        NewStr = Regex.Replace(NewStr, "[^" & AllSp & "a-zA-Z0-9\-\u4e00-\u9fa5]", " ")
        Return NewStr
    End Function

    ''' <summary>
    ''' 解析标点符号->组合检测域名->返回结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetStr() As String
        ' Returns the cleaned word list as text, each word preceded by a line break, so a
        ' non-empty result starts with vbCrLf and an empty list gives "".
        Dim resultstr As String
        resultstr = ""
        Dim TransList As List(Of String)
        TransList = OrderRemove(InputStr)
        For Each str As String In TransList
            resultstr = resultstr & vbCrLf & str
        Next
        Return resultstr
    End Function
    ''' <summary>
    ''' Walks the cleaned words and queues one lookup per accepted label and non-empty suffix;
    ''' lookups complete later and report through Settle, not through this method.
    ''' </summary>
    Public Sub Getlist()
        Dim LastPY As String = ""
        Dim chli As List(Of String) = OrderRemove(InputStr)
        ' Distinct is applied again here, though OrderRemove already removes duplicates.
        For Each str As String In chli.Distinct
            LastPY = replaceRoman(str)
            If AppIsRun = False Then
                Exit Sub
            Else
                ' A paused word is skipped, not retried after the one-second wait.
                If rulePause Then Thread.Sleep(1000) : Continue For
                If IsCN(LastPY) Then
                    ' Replaces the word with its "|"-separated pinyin spellings; for example, if
                    ' the rows hold "|zhong" and "|guo", "中国" becomes "|zhongguo".
                    LastPY = RepTxt(LastPY)
                    Dim arr As Array
                    arr = Split(LastPY, "|")
                    For i As Integer = 0 To UBound(arr)
                        ' The empty first entry from the leading "|" is dropped here only because
                        ' its length 0 is below MinLen, so a MinLen of 0 would let it through.
                        If Len(arr(i)) < MaxLen And Len(arr(i)) >= MinLen Then
                            For j = 0 To UBound(SuffArr)
                                If Not SuffArr(j) = "" Then
                                    ' Each queued lookup is spaced by 200 ms, so a word with three
                                    ' labels and two suffixes takes at least 1.2 seconds.
                                    Thread.Sleep(200)
                                    ReturnResult(str, arr(i) & SuffArr(j))
                                End If
                            Next
                        End If
                    Next
                Else
                    If Len(LastPY) < MaxLen And Len(LastPY) >= MinLen Then
                        For j = 0 To UBound(SuffArr)
                            If Not SuffArr(j) = "" Then
                                Thread.Sleep(200)
                                ReturnResult(str, LastPY & SuffArr(j))
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub
    Private Sub ReturnResult(ByVal s As String, ByVal d As String)
        ' Each lookup gets its own LatinaInDomain, which remembers the source word s so results
        ' can be matched back to it.
        Dim MyDomain As New LatinaInDomain(s, d)
        AddHandler MyDomain.MyEvent, AddressOf MyDomain_MyEvent
        ThreadPool.QueueUserWorkItem(AddressOf MyDomain.Run)
    End Sub
    ''' <summary>
    ''' 组合域名检测
    ''' </summary>
    ''' <param name="D"></param>
    ''' <remarks></remarks>
    Private Sub MyDomain_MyEvent(ByVal D As DoInfo)
        ' Forwards the DoInfo already stamped by LatinaInDomain to Latina's subscribers.
        RaiseEvent Settle(D)
    End Sub
    ''' <summary>
    ''' 清除重复组合
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplaceC(ByVal str As String) As String
        Dim comb As String
        comb = str
        Try
            Dim arr As Array
            ' Splits the "|"-separated spellings, keeps the first occurrence of each, and rejoins
            ' each with a leading "|"; on an exception the input is returned unchanged.
            arr = Split(comb, "|")
            Dim m As List(Of String) = New List(Of String)
            For Each pyz As String In arr
                m.Add(pyz)
            Next
            comb = ""
            For Each py As String In m.Distinct
                comb = comb & "|" & py
            Next
        Catch ex As Exception

        End Try
        ReplaceC = comb
    End Function
    ''' <summary>
    ''' 解析标点符号->排重->重组->返回list
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OrderRemove(ByVal str As String) As List(Of String)
        ' Produces the words Getlist and GetStr use: split on non-word characters, hyphen-trimmed,
        ' empty words dropped, long Chinese words dropped and duplicates removed in first-seen
        ' order.
        Dim newstr2 As String = ReplaceNoStr(str)
        Dim arr As Array = Split(newstr2, " ")
        Dim vchars As List(Of String) = New List(Of String)
        For Each charone As String In arr
            charone = ReplaceLr(charone)
            If charone = "" Then
            ElseIf IsCN(charone) Then
                ' Chinese words longer than four characters are dropped; "hello, 世界--ok" yields
                ' "hello", while "世界-ok" has five characters and is discarded.
                If Len(charone) <= 4 Then vchars.Add(charone)
            Else
                vchars.Add(charone)
            End If
        Next
        Dim chars As List(Of String) = New List(Of String)
        For Each ch As String In vchars.Distinct
            chars.Add(ch)
        Next
        Return chars
    End Function
    ''' <summary>
    ''' 去除首尾横线+排重
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplaceLr(ByVal str As String) As String
        ' Collapses runs of hyphens to one, then strips hyphens from both ends, so "--a---b-"
        ' becomes "a-b" and "---" becomes "".
        Dim NewStr As String = str
        Try
            Do While InStr(NewStr, "--") <> 0
                NewStr = Replace(NewStr, "--", "-")
            Loop
            Do While Left(NewStr, 1) = "-"
                NewStr = Right(NewStr, Len(NewStr) - 1)
            Loop
            Do While Right(NewStr, 1) = "-"
                NewStr = Left(NewStr, Len(NewStr) - 1)
            Loop
        Catch ex As Exception

        End Try
        ReplaceLr = NewStr
    End Function
    ''' <summary>
    ''' 特殊字母转换为普通拉丁字母
    ''' </summary>
    ''' <param name="Str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function replaceRoman(ByVal Str As String) As String
        Dim NewStr As String
        ' Lowercases first, then applies each character class in turn, replacing its members with
        ' the given Latin letter or pair, so "Straße" becomes "strasse".
        NewStr = LCase(Str)
        Try
            NewStr = Regex.Replace(NewStr, "[àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫ]", "a")
            NewStr = Regex.Replace(NewStr, "[ɓƀḃб]", "b")
            NewStr = Regex.Replace(NewStr, "[çćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿ]", "c")
            NewStr = Regex.Replace(NewStr, "[ḍďđɖɗḋḑd̂дђџ]", "d")
            NewStr = Regex.Replace(NewStr, "[èéêëēĕėęěẹẽеӗёєэѣ]", "e")
            NewStr = Regex.Replace(NewStr, "[ƒḟf̀фѳ]", "f")
            NewStr = Regex.Replace(NewStr, "[g̃ĝğġģɠǥǧǵ̀g̀гѓғҕґ]", "g")
            NewStr = Regex.Replace(NewStr, "[ĥħȟḫḥḩһх]", "h")
            NewStr = Regex.Replace(NewStr, "[iìíîïĩīĭįǐɨịıӣиӥйїі]", "i")
            NewStr = Regex.Replace(NewStr, "[ĵǰɉj́ј]", "j")
            NewStr = Regex.Replace(NewStr, "[ķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќ]", "k")
            NewStr = Regex.Replace(NewStr, "[ĺļľłl̂лљӆ]", "l")
            NewStr = Regex.Replace(NewStr, "[ḿṁм]", "m")
            NewStr = Regex.Replace(NewStr, "[ñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈ]", "n")
            NewStr = Regex.Replace(NewStr, "[òóôõöọ̈ōŏőơǫọоӧөӫҩ]", "o")
            NewStr = Regex.Replace(NewStr, "[ƥṗṕпҧр]", "p")
            NewStr = Regex.Replace(NewStr, "[ԛ]", "q")
            NewStr = Regex.Replace(NewStr, "[ŕŗřrɽ]", "r")
            NewStr = Regex.Replace(NewStr, "[śŝşšșṡṣs̀сҫшщ]", "s")
            NewStr = Regex.Replace(NewStr, "[ṭţťŧƭʈțṫt̀ẗтԏҭ]", "t")
            NewStr = Regex.Replace(NewStr, "[ùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұю]", "u")
            NewStr = Regex.Replace(NewStr, "[в]", "v")
            NewStr = Regex.Replace(NewStr, "[[ŵẁẃẅԝ]", "w")
            NewStr = Regex.Replace(NewStr, "[ẋҳ]", "x")
            NewStr = Regex.Replace(NewStr, "[ýŷÿƴỳỹȳыӹѵ]", "y")
            NewStr = Regex.Replace(NewStr, "[źżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕ]", "z")
            NewStr = Regex.Replace(NewStr, "[æӕ]", "ae")
            NewStr = Regex.Replace(NewStr, "[ß]", "ss")
            NewStr = Regex.Replace(NewStr, "[þ]", "th")
            NewStr = Regex.Replace(NewStr, "[ĳ]", "ij")
            NewStr = Regex.Replace(NewStr, "[Ю]", "io")
            NewStr = Regex.Replace(NewStr, "[œ]", "oe")
            ' Apostrophes are removed rather than mapped.
            NewStr = Regex.Replace(NewStr, "[']", "")
        Catch ex As Exception
            ' Any regex failure is swallowed and the text converted so far is returned.
            ex = Nothing
        End Try
        Return NewStr
    End Function
End Class
''' <summary>
''' Holds one label to check and the source word it came from, passing the DomainQ result back out
''' with the source attached.
''' </summary>
Class LatinaInDomain
    Dim Source As String = ""
    ''' <summary>
    ''' 当前查询组合域名
    ''' </summary>
    ''' <remarks></remarks>
    Private NowDomain As String = ""
    ''' <summary>
    ''' 多线程检测：实例化一个组合域名信息检测单次处理
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="d"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal s As String, ByVal d As String)
        Source = s
        NowDomain = d
    End Sub
    ''' <summary>
    ''' 用线程池运行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Run()
        ' A second thread-pool hop: Run itself executes on the pool and queues DomainQ.DoMainIsReg
        ' as separate work.
        Dim MyDomain As New DomainQ(NowDomain)
        AddHandler MyDomain.ReDoinfo, AddressOf MyDomain_MyEvent
        ThreadPool.QueueUserWorkItem(AddressOf MyDomain.DoMainIsReg)
    End Sub
    ''' <summary>
    ''' 查询完并且有讯息返回时触发
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks></remarks>
    Public Event MyEvent(ByVal d As DoInfo)
    Private Sub MyDomain_MyEvent(ByVal d As DoInfo)
        ' Stores the source word in the result's Beian field before re-raising, so every Settle
        ' carries the word that produced the label.
        d.Beian = Source
        RaiseEvent MyEvent(d)
    End Sub
End Class
''' <summary>
''' Sorts ListViewItems by the text of one sub-item column, case-insensitively, in the direction
''' given by Order.
''' </summary>
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer
    ''' <summary>
    ''' The path is fixed when the sorter is created, combining the startup folder with the value
    ''' from checkTime().
    ''' </summary>
    Dim DebugFile As String = Application.StartupPath & "\ListViewColumnSorter" & checkTime() & ".txt"
    Private ColumnToSort As Int32
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        ColumnToSort = 0
        OrderOfSort = SortOrder.None
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Try
            Dim compareResult As Integer
            Dim listviewX As ListViewItem
            Dim listviewY As ListViewItem
            listviewX = CType(x, ListViewItem)
            listviewY = CType(y, ListViewItem)
            ' Compares the text of sub-item ColumnToSort in both rows, so SortColumn must be a
            ' valid index for every row.
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
            If OrderOfSort = SortOrder.Ascending Then
                Return compareResult
            ElseIf OrderOfSort = SortOrder.Descending Then
                Return (-compareResult)
            Else
                ' With SortOrder.None every pair compares equal, leaving the list's order to the
                ' sort routine.
                Return 0
            End If
        Catch ex As Exception
            ' Any failure, such as an out-of-range column or an item that is not a ListViewItem,
            ' is treated as equal.
            Return 0
        End Try
    End Function

    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
