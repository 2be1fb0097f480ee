' Turns free text into candidate domain names. OrderRemove lowercases the input, blanks
' unsupported characters and splits it into distinct words, and replaceRoman folds accented and
' Cyrillic letters to ASCII. Words holding double-byte characters are spelled out through a pinyin
' table in a Jet database file, keeping every reading combination. Getlist filters each candidate
' by MinLen and MaxLen, appends every constructor suffix and raises Settle for each name, then
' raises a final "#RunOver#" pair. InDomain takes one candidate, runs a DomainQ registration check
' on the thread pool and reports the DoInfo, with its source word attached, through ReturnDo.
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Threading

Public Class LaDing
    Private InputStr As String = ""
    Private SelSuff As String = ""
    Private AllDoNums As Double = 1.0
    Private AppIsRun As Boolean = False
    Private rulePause As Boolean = True
    ''' <summary>
    ''' Holds a single empty string until the three-argument constructor replaces it; Getlist skips
    ''' empty suffixes, so an instance built with New() or New(str) raises no candidates, only the
    ''' end marker.
    ''' </summary>
    Private SuffArr As Array = Split(SelSuff, ",")
    ''' <summary>
    ''' Accented Latin and Cyrillic letters that ReplaceNoStr keeps alongside ASCII letters, digits,
    ''' hyphens and CJK ideographs; replaceRoman later folds them to ASCII.
    ''' </summary>
    Private AllSp = "àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫɓƀḃбçćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿḍďđɖɗḋḑd̂дђџèéêëēĕėęěẹẽеӗёєэѣƒḟf̀фѳg̃ĝğġģɠǥǧǵ̀g̀гѓғҕґĥħȟḫḥḩһхiìíîïĩīĭįǐɨịıӣиӥйїіĵǰɉj́јķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќĺļľłl̂лљӆḿṁмñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈòóôõöọ̈ōŏőơǫọоӧөӫҩƥṗṕпҧрԛŕŗřrɽśŝşšșṡṣs̀сҫшщṭţťŧƭʈțṫt̀ẗтԏҭùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұювŵẁẃẅԝẋҳýŷÿƴỳỹȳыӹѵźżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕæӕßþĳЮœ"
    ''' <summary>
    ''' Jet OLE DB connection to CnLib.Dll in the application startup folder; RepTxt reads its CnStr
    ''' table, which maps a character to its pinyin readings.
    ''' </summary>
    Private ConnStr As String = "provider=microsoft.jet.oledb.4.0;data source=" + System.Windows.Forms.Application.StartupPath + "\CnLib.Dll"
    Private Conn As OleDbConnection
    Private Name As String = ""
    ''' <summary>
    ''' Getlist keeps a name only when MinLen &lt;= length &lt; MaxLen, so with these defaults
    ''' lengths 2 to 15 pass.
    ''' </summary>
    Private MinLen As Integer = 2
    Private MaxLen As Integer = 16
    ''' <summary>
    ''' Raised with (source word, candidate name) for each candidate, and once at the end of Getlist
    ''' with "#RunOver#" as the first argument.
    ''' </summary>
    Public Event Settle(ByVal source As String, ByVal re As String)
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
    Sub New()
    End Sub
    Public Sub New(ByVal str As String)
        InputStr = str
    End Sub
    ''' <summary>
    ''' Suffixes are lowercased and split on "|", e.g. "com|NET" gives com and net.
    ''' </summary>
    Public Sub New(ByVal str As String, ByVal suff As String)
        InputStr = str
        SelSuff = LCase(suff)
        SuffArr = Split(SelSuff, "|")
    End Sub
    Public Sub SelStr()
    End Sub
    ''' <summary>
    ''' True when, after folding, at least one character has a negative Asc code, which makes
    ''' CharacterLen exceed Len; plain ASCII words give False.
    ''' </summary>
    Private Function IsCN(ByVal str As String) As Boolean
        str = replaceRoman(str)
        If CharacterLen(str) = Len(str) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Counts each character with a negative Asc code twice, e.g. a 3-character string with one
    ''' such character yields 4.
    ''' </summary>
    Private Function CharacterLen(ByVal s_str As String) As Integer
        Dim l_length As Integer
        Dim l_loopPosition As Integer
        l_length = Len(s_str)
        Dim intCntEn As Integer
        For l_loopPosition = 1 To l_length
            If Asc(Mid(s_str, l_loopPosition, 1)) < 0 Then intCntEn = intCntEn + 1
        Next
        CharacterLen = l_length + intCntEn
    End Function
    ''' <summary>
    ''' Builds every pinyin spelling of the first 100 characters of str as a "|"-prefixed list: each
    ''' character is looked up in CnStr, and a character not found stands for itself. The connection
    ''' is opened here and closed on both success and failure, so each call needs the database file
    ''' present.
    ''' </summary>
    Private Function RepTxt(ByVal str)
        Conn = New OleDbConnection(ConnStr)
        Conn.Open()
        Dim PyStr As String = ""
        For i As Integer = 1 To 100
            If Len(str) < i Then Exit For
            Dim CharRs As OleDbDataReader
            Dim SelStr As String
            Dim strchar = Mid(str, i, 1)
            SelStr = "select pinyin from CnStr where CnChar=?"
            Try
                Dim Com As New OleDbCommand(SelStr, Conn)
                ' OleDb binds parameters by position, so the name "?" carries no meaning; only the
                ' order matters.
                Com.Parameters.AddWithValue("?", strchar)
                CharRs = Com.ExecuteReader()

                If CharRs.Read() Then
                    ' The pinyin value is combined with everything built so far; each reading is
                    ' taken as "|"-prefixed text, like the fallback below.
                    PyStr = chongzuPY(PyStr, CharRs.Item(0))
                Else
                    PyStr = chongzuPY(PyStr, "|" + strchar)
                End If
                CharRs.Close()
                CharRs = Nothing
            Catch ex As Exception
                ' A failed lookup is not dropped: Getlist ends and reports it with the end marker.
                Conn.Close()
                Throw
            End Try

        Next
        Conn.Close()
        ' ReplaceC drops duplicate spellings, but its leading empty entry yields "||", e.g.
        ' "|ab|ab" becomes "||ab" before this loop makes it "|ab".
        Dim reRstr = ReplaceC(PyStr)
        While InStr(reRstr, "||") <> 0
            reRstr = Replace(reRstr, "||", "|")
        End While
        Return reRstr
    End Function
    ''' <summary>
    ''' Cartesian product of two "|"-prefixed lists; the loops start at index 1 to skip the empty
    ''' part before the first "|". Example: "|zhang|chang" with "|san" gives "|zhangsan|changsan".
    ''' An empty str1 means this is the first character, so str2 is returned unchanged.
    ''' </summary>
    Private Function chongzuPY(ByVal str1, ByVal str2)
        If str1 = "" Then
            Return str2
        End If
        Dim re As String = ""
        Dim sh1, sh2 As Array
        sh1 = Split(str1, "|")
        sh2 = Split(str2, "|")
        For i As Integer = 1 To UBound(sh1)
            For j As Integer = 1 To UBound(sh2)
                re = re & "|" & sh1(i) & sh2(j)
            Next
        Next
        Return re
    End Function
    Private Function ReplaceNoStr(ByVal str As String)
        Dim s As String = LCase(str)
        ' Anything outside AllSp, ASCII letters, digits, hyphen and the CJK range U+4E00 to U+9FA5
        ' becomes a space, so punctuation splits words in OrderRemove.
        s = Regex.Replace(s, "[^" & AllSp & "a-zA-Z0-9\-\u4e00-\u9fa5]", " ")
        Return s
    End Function
    ''' <summary>
    ''' Lists the cleaned distinct words, each preceded by CRLF, so the result starts with a line
    ''' break.
    ''' </summary>
    Public Function GetStr() As String
        Dim rdom As String = ""
        Dim sh As List(Of String) = OrderRemove(InputStr)
        For Each item As String In sh
            rdom = rdom & vbCrLf & item
        Next
        Return rdom

    End Function
    ''' <summary>
    ''' Runs on the caller's thread and sleeps 200 ms before each Settle, so a word with several
    ''' readings and suffixes takes a second or more.
    ''' </summary>
    Public Sub Getlist()
        Try
            Dim sh As List(Of String) = OrderRemove(InputStr)
            Dim reStr As String
            For Each item As String In sh.Distinct
                reStr = replaceRoman(item)
                If IsCN(reStr) Then
                    reStr = RepTxt(reStr)
                    ' Index 0 is the empty part before the first "|"; the length check below
                    ' excludes it as long as MinLen is above zero.
                    Dim ectArr As Array = Split(reStr, "|")

                    For i As Integer = 0 To UBound(ectArr)
                        If Len(ectArr(i)) < MaxLen And Len(ectArr(i)) >= MinLen Then
                            For j As Integer = 0 To UBound(SuffArr)
                                If SuffArr(j) <> "" Then

                                    Thread.Sleep(200)
                                    ReturnResult(item, ectArr(i) & "." & SuffArr(j))


                                End If

                            Next
                        End If

                    Next
                ElseIf Len(reStr) < MaxLen And Len(reStr) >= MinLen Then
                    ' Words without double-byte characters are used directly after folding, e.g.
                    ' "Café" with suffix com gives "cafe.com".
                    For j As Integer = 0 To UBound(SuffArr)
                        If SuffArr(j) <> "" Then

                            Thread.Sleep(200)
                            ReturnResult(item, reStr & "." & SuffArr(j))


                        End If

                    Next

                End If

            Next
            ' This end marker is raised when the whole loop finishes. An exception ends the run
            ' with the marker and the error message in place of the second "#RunOver#".
            RaiseEvent Settle("#RunOver#", "#RunOver#")
        Catch ex As Exception
            RaiseEvent Settle("#RunOver#", ex.Message)
        End Try
    End Sub
    Private Sub ReturnResult(ByVal S As String, ByVal d As String)

        RaiseEvent Settle(S, d)

    End Sub
    ''' <summary>
    ''' Relays a DoInfo unchanged through ReturnDoinfo.
    ''' </summary>
    Private Sub MyDomain_ReturnDo(ByVal d As DoInfo)

        RaiseEvent ReturnDoinfo(d)
    End Sub
    Public Event ReturnDo(ByVal D As String)
    Public Event ReturnDoinfo(ByVal d As DoInfo)
    ''' <summary>
    ''' Removes repeated "|" entries while keeping first-occurrence order; on any failure the input
    ''' is returned as it was.
    ''' </summary>
    Private Function ReplaceC(ByVal str As String) As String
        Dim repeatstr As String = str
        Try


            Dim sh As Array = Split(repeatstr, "|")

            Dim list1 = New List(Of String)

            For Each item As String In sh
                list1.Add(item)
            Next

            repeatstr = ""

            For Each item As String In list1.Distinct
                repeatstr = repeatstr & "|" & item

            Next
        Catch ex As Exception

        End Try

        Return repeatstr
    End Function
    ''' <summary>
    ''' Splits the cleaned text on spaces, trims hyphens from each word and drops empty ones. Words
    ''' with double-byte characters are kept only up to 4 characters, other words at any length, and
    ''' duplicates are then removed in order.
    ''' </summary>
    Private Function OrderRemove(ByVal str As String) As List(Of String)
        Dim OKstr As String = ReplaceNoStr(str)
        Dim pArr As Array = Split(OKstr, " ")
        Dim listStr As New List(Of String)
        Dim listOK As New List(Of String)

        For Each item As String In pArr
            item = ReplaceLr(item)
            If item = "" Then

            ElseIf IsCN(item) Then
                If Len(item) <= 4 Then
                    listStr.Add(item)
                End If

            Else
                listStr.Add(item)
            End If

        Next
        For Each item As String In listStr.Distinct
            listOK.Add(item)
        Next
        Return listOK
    End Function
    ''' <summary>
    ''' Collapses hyphen runs and strips hyphens at both ends, e.g. "--ab---c-" becomes "ab-c" and
    ''' "---" becomes "".
    ''' </summary>
    Private Function ReplaceLr(ByVal str As String) As String
        Dim re As String = str
        Try

            While InStr(re, "--") <> 0

                re = Replace(re, "--", "-")
            End While
            While Left(re, 1) = "-"
                re = Right(re, Len(re) - 1)
            End While
            While Right(re, 1) = "-"
                re = Left(re, Len(re) - 1)
            End While
        Catch ex As Exception

        End Try
        Return re
    End Function

    ''' <summary>
    ''' Lowercases first, so uppercase accented letters fall into the lowercase classes below; each
    ''' class replaces single code points, and apostrophes are deleted. If a regex throws, the text
    ''' as converted so far is returned.
    ''' </summary>
    Public Function replaceRoman(ByVal Str As String) As String
        Dim res = LCase(Str)
        Try


            '将字符中所有法语头上的罗马字母替换为26个英文字母

            res = Regex.Replace(res, "[àáâãäåāăąǟȧⱥḁạ̈a̋ǎаӓӑәӛяѫ]", "a")

            res = Regex.Replace(res, "[ɓƀḃб]", "b")

            res = Regex.Replace(res, "[çćĉċčƈc̣̄̀̆c̣c̄c̈c̀c̆ç̆ћцҵчҷӌӵҹҽҿ]", "c")

            res = Regex.Replace(res, "[ḍďđɖɗḋḑd̂дђџ]", "d")

            res = Regex.Replace(res, "[èéêëēĕėęěẹẽеӗёєэѣ]", "e")

            res = Regex.Replace(res, "[ƒḟf̀фѳ]", "f")

            res = Regex.Replace(res, "[g̃ĝğġģɠǥǧǵ̀g̀гѓғҕґ]", "g")

            res = Regex.Replace(res, "[ĥħȟḫḥḩһх]", "h")

            res = Regex.Replace(res, "[iìíîïĩīĭįǐɨịıӣиӥйїі]", "i")

            res = Regex.Replace(res, "[ĵǰɉj́ј]", "j")

            res = Regex.Replace(res, "[ķƙǩḳk̂̄̀ḱk̂k̄k̀кӄҝҡҟқќ]", "k")

            res = Regex.Replace(res, "[ĺļľłl̂лљӆ]", "l")

            res = Regex.Replace(res, "[ḿṁм]", "m")

            res = Regex.Replace(res, "[ñńņňɲǹn̂ṇṅ̄n̄нњңӊҥԋӈ]", "n")

            res = Regex.Replace(res, "[òóôõöọ̈ōŏőơǫọоӧөӫҩ]", "o")

            res = Regex.Replace(res, "[ƥṗṕпҧр]", "p")

            res = Regex.Replace(res, "[ԛ]", "q")

            res = Regex.Replace(res, "[ŕŗřrɽ]", "r")

            res = Regex.Replace(res, "[śŝşšșṡṣs̀сҫшщ]", "s")

            res = Regex.Replace(res, "[ṭţťŧƭʈțṫt̀ẗтԏҭ]", "t")

            res = Regex.Replace(res, "[ùúûüũūŭůűųưʉụu̇̄u̇ụ̈ụ̄уӱӯўӳүұю]", "u")

            res = Regex.Replace(res, "[в]", "v")

            res = Regex.Replace(res, "[[ŵẁẃẅԝ]", "w")

            res = Regex.Replace(res, "[ẋҳ]", "x")

            res = Regex.Replace(res, "[ýŷÿƴỳỹȳыӹѵ]", "y")

            res = Regex.Replace(res, "[źżžz̆ƶǯẑz̧̄̆ž̧z̄z̈жҗӝӂзӟӡѕ]", "z")


            res = Regex.Replace(res, "[æӕ]", "ae") '將ae，ӕ转换英文

            res = Regex.Replace(res, "[ß]", "ss")

            res = Regex.Replace(res, "[þ]", "th")

            res = Regex.Replace(res, "[ĳ]", "ij")

            res = Regex.Replace(res, "[Ю]", "io")

            res = Regex.Replace(res, "[œ]", "oe")

            res = Regex.Replace(res, "[']", "")

        Catch ex As Exception


        End Try
        Return res

    End Function

End Class

''' <summary>
''' Checks one candidate domain in the background and tags the result with the word it came from.
''' </summary>
Public Class InDomain
    Private Source As String = ""
    Private NowDomain As String = ""
    Private Lab As String = ""
    Sub New(ByVal s As String, ByVal d As String)
        Source = s
        NowDomain = d

    End Sub
    ''' <summary>
    ''' Returns at once; DoMainIsReg runs as a thread-pool work item and its outcome arrives later
    ''' through ReturnDo. The handler is attached before queuing so that an early reply still
    ''' reaches it.
    ''' </summary>
    Public Sub Run()
        Dim doth As DomainQ = New DomainQ(NowDomain)

        AddHandler doth.ReDoinfo, AddressOf Doth_ReDoinfo
        Threading.ThreadPool.QueueUserWorkItem(Sub() doth.DoMainIsReg())

    End Sub
    ''' <summary>
    ''' Stores the source word in Beian before passing the DoInfo on.
    ''' </summary>
    Private Sub Doth_ReDoinfo(ByVal re As DoInfo)
        re.Beian = Source
        RaiseEvent ReturnDo(re)
    End Sub
    Public Event ReturnDo(ByVal d As DoInfo)

End Class
