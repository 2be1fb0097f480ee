''' <summary>
''' Reads text files either whole or line by line, and writes FileValue to FileName, creating
''' missing directories first. Line-by-line reading cleans each line into a DoInfo, drops those
''' failing the length, type and suffix filters, and queues a DomainQ lookup for each survivor on
''' the thread pool. Each DomainQ result is relayed through ReturnDo, while file contents and
''' completion notices go out through MyEvent with a tag. Filters, pacing and the stop flag are
''' shared fields and should be set through the properties before a read starts; _IsStop can be set
''' during a read to end it.
''' </summary>
Public Class Text
    Dim FileName As String '文件路径
    Dim FileValue As String = ""
    Public Property _ThSleep() As Integer
        Get
            Return ThSleep
        End Get
        Set(ByVal value As Integer)
            ThSleep = value
        End Set
    End Property
    ''' <summary>
    ''' The per-line delay in milliseconds, stored as a String, so _ThSleep converts on each get and
    ''' set.
    ''' </summary>
    Private ThSleep As String = 100
    Public Property _IsStop() As Boolean
        Get
            Return StopRun
        End Get
        Set(ByVal value As Boolean)
            StopRun = value
        End Set
    End Property
    ''' <summary>
    ''' Checked once per line at the top of the read loop; setting it True ends the read before the
    ''' next line.
    ''' </summary>
    Private StopRun As Boolean = False
    Public Property _FileValue() As String
        Get
            Return FileValue
        End Get
        Set(ByVal value As String)
            FileValue = value
        End Set
    End Property
    Public Property _StrLen() As Integer
        Get
            Return StrLen
        End Get
        Set(ByVal value As Integer)
            StrLen = value
        End Set
    End Property
    ''' <summary>
    ''' A value of 0 turns the length filter off; otherwise only domains of exactly this length are
    ''' queued. StrTyp below uses 0 the same way.
    ''' </summary>
    Private StrLen As Integer = 5
    Public Property _StrTyp() As Integer
        Get
            Return StrTyp
        End Get
        Set(ByVal value As Integer)
            StrTyp = value
        End Set
    End Property
    Private StrTyp As Integer = 0
    Public Property _StrSuff() As String
        Get
            Return StrSuf
        End Get
        Set(ByVal value As String)
            StrSuf = value
        End Set
    End Property
    ''' <summary>
    ''' The value 全部 (all) turns the suffix filter off; any other value must equal the DoInfo suffix
    ''' exactly.
    ''' </summary>
    Private StrSuf As String = "全部"
    '事件声明
    Public Event MyEvent(ByVal ReType As String, ByVal nReturn As String)
    Public Event ReturnDo(ByVal Dinfo As DoInfo)
    Public Sub New()

    End Sub

    Public Sub New(ByVal Files As String) '构造函数
        FileName = Files
    End Sub
    Public Sub New(ByVal Files As String, ByVal Str As String) '构造函数
        FileName = Files
        FileValue = Str
    End Sub
    '读取文件返回string 字符串
    Public Sub GetStr()
        ' A failed read yields an empty payload rather than an exception, because GetTxt catches
        ' it; all three Get variants use the tag "GetStr".
        Dim NowStr As String = GetTxt(FileName)
        RaiseEvent MyEvent("GetStr", NowStr)
    End Sub
    Public Sub GetStrS()
        Dim NowStr As String = GetTxtS(FileName)
        RaiseEvent MyEvent("GetStr", NowStr)
    End Sub
    Public Sub GetStrV()
        Dim NowStr As String = GetTxtV(FileName)
        RaiseEvent MyEvent("GetStr", NowStr)
    End Sub
    Public Sub SelDo()
        Dim NowStr As String = GetTxt(FileName)
        NowStr = ReplaceTrimStr(NowStr)


    End Sub
    '*********多线程处理意见
    Public Sub GetStrL()
        Try
            Dim sReader As New System.IO.StreamReader(FileName)
            ' The Using block disposes the reader whether the loop ends by stop or at end of file.
            Using sReader
            Dim n As String = ""
            Do
                If StopRun = True Then
                    Exit Do
                End If
                n = sReader.ReadLine()
                If Not n Is Nothing Then
                    If Left(n, 1) = "[" Then GoTo Dontd
                    ' ReplaceNoStr lowercases the line and strips everything but letters, digits,
                    ' '-' and '.', so " Ab_c.COM" becomes "abc.com".
                    Dim re As New DoInfo(ReplaceNoStr(n)) '去掉所有非数字与字母和.-的字符串
                    ' InStr gives 0 when there is no dot and 1 for a leading dot, and both are
                    ' rejected; "abc.com" has its dot at 4 and passes.
                    If InStr(re.Dname, ".") <= 1 Then GoTo Dontd
                    If StrLen <> 0 And StrLen <> re.length Then GoTo Dontd
                    If StrTyp <> 0 And StrTyp <> re.Type Then GoTo Dontd
                    If StrSuf <> "全部" And StrSuf <> re.Suffix Then GoTo Dontd


                    ' Each accepted line gets its own DomainQ and handler, and the work item runs
                    ' its lookup on a pool thread, so results can arrive in any order and after
                    ' RunOver.
                    Dim Doth As New DomainQ(re)
                    AddHandler Doth.ReDoinfo, AddressOf Doth_ReDoinfo
                    Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(Sub() Doth.DoMainIsReg())) '加入线程池
                End If

' Rejected lines jump here, so they still wait ThSleep; pacing applies to every line read.
Dontd:

                System.Threading.Thread.Sleep(ThSleep)
            Loop Until n Is Nothing
            End Using
            ' Means reading has ended, by stop or end of file, and the file is closed; queued
            ' lookups may still be running. Not raised if an exception occurs.
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception
            ' A missing or unreadable file also ends here.
            Console.Write(System.Environment.NewLine & "error!")

        End Try
    End Sub

    ''' <summary>
    ''' Reads the same way as GetStrL, but an exception is swallowed with no console output.
    ''' </summary>
    Public Sub GetByL()
        Try
            Dim sReader As New System.IO.StreamReader(FileName)
            Using sReader
            Dim n As String = ""
            Do
                If StopRun = True Then
                    Exit Do
                End If
                n = sReader.ReadLine()
                If Not n Is Nothing Then
                    If Left(n, 1) = "[" Then GoTo Dontd
                    Dim re As New DoInfo(ReplaceNoStr(n))
                    If InStr(re.Dname, ".") <= 1 Then GoTo Dontd
                    If StrLen <> 0 And StrLen <> re.length Then GoTo Dontd
                    If StrTyp <> 0 And StrTyp <> re.Type Then GoTo Dontd
                    If StrSuf <> "全部" And StrSuf <> re.Suffix Then GoTo Dontd
                    Dim Doth As New DomainQ(re)
                    AddHandler Doth.ReDoinfo, AddressOf Doth_ReDoinfo
                    Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(Sub() Doth.DoMainIsReg())) '加入线程池
                End If

Dontd:

                System.Threading.Thread.Sleep(ThSleep)
            Loop Until n Is Nothing
            End Using
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Doth_ReDoinfo(re As DoInfo)
        RaiseEvent ReturnDo(re)
    End Sub

    '指定字符串与路径返回新的字符串
    Public Function GetTxt(ByVal FilePath As String)
        Try
            GetTxt = System.IO.File.ReadAllText(FilePath)
            ' Removes carriage returns, so CRLF line ends become LF, then trims only leading and
            ' trailing spaces.
            GetTxt = Trim(Replace(GetTxt, vbCr, ""))
        Catch ex As Exception
            GetTxt = ""
            ex = Nothing
        End Try

    End Function
    Public Function GetTxtS(ByVal FilePath As String)
        Try
            GetTxtS = System.IO.File.ReadAllText(FilePath)
            ' Disallowed characters become spaces instead of being removed, so "a.com,b.net"
            ' becomes "a.com b.net" and the names stay apart.
            GetTxtS = ReplaceTrimStr(GetTxtS)
        Catch ex As Exception
            GetTxtS = ""
            ex = Nothing
        End Try

    End Function
    Public Function GetTxtV(ByVal FilePath As String)

        Try
            GetTxtV = System.IO.File.ReadAllText(FilePath)
        Catch ex As Exception
            GetTxtV = ""
            ex = Nothing
        End Try

    End Function

    Public Sub GetFiles()
        Dim n As String = GetAllFile(FileName)
        RaiseEvent MyEvent("GetStr", n)
    End Sub

    Public Sub CreatFile()
        ' An existing file is left untouched and reported as "AppendFile"/"OK".
        If blnFileExist(FileName) = False Then
            Dim SlashPos As Integer = 1
            Dim i As Integer = 1
            Dim e As String
            ' Creates each parent folder in turn: for "C:\a\b\f.txt" the last backslash is at 7,
            ' and the passes stop at 3, 5 and 7, giving "C:", "C:\a" and "C:\a\b". With no
            ' backslash the loop does not run, and at most 50 levels are visited.
            Do Until SlashPos >= InStrRev(FileName, "\")
                SlashPos = InStr(SlashPos + 1, FileName, "\")
                e = Left(FileName, SlashPos - 1)
                If blnFileExist(e) = False Then BulidFord(e)
                Threading.Thread.Sleep(10)
                i = i + 1
                If i > 50 Then Exit Do
            Loop

            If writetext(2) Then
                RaiseEvent MyEvent("CreatFile", "OK")
            Else
                RaiseEvent MyEvent("CreatFile", "Err")
            End If
        Else
            RaiseEvent MyEvent("AppendFile", "OK")
        End If
    End Sub

    ''' <summary>
    ''' A new file gets Create mode after its folders are built, and an existing one gets Append;
    ''' neither outcome raises an event.
    ''' </summary>
    Public Sub WriteFile() '追加模式，只写，如果没有该文件，或目录，都创建
        If blnFileExist(FileName) = False Then
            Dim SlashPos As Integer = 1
            Dim i As Integer = 1
            Dim e As String
            Do Until SlashPos >= InStrRev(FileName, "\")
                SlashPos = InStr(SlashPos + 1, FileName, "\")
                e = Left(FileName, SlashPos - 1)
                If blnFileExist(e) = False Then BulidFord(e)
                Threading.Thread.Sleep(10)
                i = i + 1
                If i > 50 Then Exit Do
            Loop

            writetext(2)

        Else

            writetext(1)
        End If
    End Sub
    Public Sub ReCreatFile()

        ' Overwrites FileName with FileValue without building any missing folders.
        writetext(2)


    End Sub

    Private Function ReplaceNoStr(ByVal str As String)
        Dim n As String
        n = LCase(str)
        n = System.Text.RegularExpressions.Regex.Replace(n, "[^a-zA-Z0-9\-\.]", "") ' 不匹配数字、小写字母、减号和点

        Return n
    End Function

    Private Function ReplaceTrimStr(ByVal str As String)
        Dim n As String
        n = LCase(str)
        ' "Ab,Cd.COM" becomes "ab cd.com".
        n = System.Text.RegularExpressions.Regex.Replace(n, "[^a-zA-Z0-9\-\.]", " ") ' 不匹配数字、小写字母、减号和点

        Return n
    End Function
    '写文件，默认是覆盖写文件
    ' 追加模式：前面的内容会被保留，并将内容加载到已有文件的末尾
    'Create模式：清空已有文件或创建文件
    'writetext(指定模式) ;若不提供，均以创建模式打开文件，覆盖原内容
    '追加写入：writetext(1),创建/覆盖写入：writetext(2)
    ' Returns True when FileValue was written.
    Public Function writetext(opi As Object) As Boolean
        Try
            Dim NowFile As String = FileName
            ' An empty FileName leaves the function with its default result, False.
            If NowFile = "" Then Exit Function
            Dim NowMode As System.IO.FileMode
            Select Case opi
                Case 1
                    NowMode = System.IO.FileMode.Append
                Case 2
                    NowMode = System.IO.FileMode.Create
                Case 3
                    ' Open requires an existing file and writes from its start without truncating
                    ' it, so longer old content stays after the new text.
                    NowMode = System.IO.FileMode.Open
                Case Else
                    NowMode = System.IO.FileMode.Create
            End Select
            Dim file As New System.IO.FileStream(NowFile, NowMode)
            Dim sw As New System.IO.StreamWriter(file)
            ' WriteLine adds a line break after FileValue, so each append begins on a new line.
            sw.WriteLine(FileValue)
            sw.Close()
            file.Close()
            Return True
        Catch ex As Exception
            ' Any I/O error ends here and returns False.
            ex = Nothing
            Return False
        End Try
    End Function

End Class
