Imports System.Data.OleDb, System.Xml, System.IO, System.Security.Cryptography, System.Text, system.Net, System.Net.NetworkInformation, System.Net.Sockets, System.Threading
Imports System.CodeDom.Compiler, System.Reflection

Module PublicFn
    Public DesSkey As String = "CHANGEME" '密钥一定要是8个字符的
    ''' <summary>
    ''' Pipe-separated list of domain suffixes, each entry keeping its leading dot, such as ".com".
    ''' </summary>
    Public EnCom As String = ".com|.cn|.net|.org|.tv|.mobi|.name|.biz|.cd|.hk|.us|.me|.info|.cc|.so|.co|.中国"
    Public CnCom As String = ".com|.net|.cc|.公司|.网络|.香港|.tel|.tv|.biz|.name|.中国|.cn" '中文类型域名
    Public DragN As Integer = 0
    Public DragI As Integer = -1
    Public SelDo As String = "|" '选中的DO其它的展开
    Public rulePause As Boolean = False '文件传输是否暂停

    Public AppIsRun As Boolean = False '软件是否已运行

    Public DoReg_Page As String = "about:blank"
    Public Soft_Name As String = ""
    Public Ad_Url As String = ""
    Public User_Reg As String = ""
    Public Userid As String = ""
    Public PassWord As String = ""


    Private Conn As OleDbConnection
    ''' <summary>
    ''' Jet 4.0 connection string; the database path is built from the program's startup folder, so
    ''' it does not depend on the current directory.
    ''' </summary>
    Private ConnStr As String = "provider=microsoft.jet.oledb.4.0;data source=" & Application.StartupPath & "\access\mywords.mdb"
    '除了a-z0-9-以外转成-
    Public Function URLEncoding(ByVal vstrIn As Object)
        Dim strReturn As String = ""
        Dim i As Integer
        Dim ThisChr As Char
        Dim Inthex As Integer
        Dim Hex1 As Integer
        Dim Hex2 As Integer

        ' Walks the input one character at a time, 1-based as Mid expects. A character whose Asc
        ' code lies strictly between -255 and 255 is copied unchanged, spaces and punctuation
        ' included; any other is written as two %XX groups, one for the high byte and one for the
        ' low byte of its code.
        For i = 1 To Len(vstrIn)
            ThisChr = Mid(vstrIn, i, 1)
            If Math.Abs(Asc(ThisChr)) < 255 Then
                strReturn = strReturn & ThisChr
            Else
                Inthex = Asc(ThisChr)
                ' Asc can return a negative double-byte code, and adding 65536 makes it unsigned:
                ' -10544 becomes 54992 (&HD6D0), which is written as %D6%D0.
                If Inthex < 0 Then Inthex = Inthex + 65536
                Hex1 = (Inthex And 65280) \ 255
                Hex2 = Inthex And 255
                strReturn = strReturn & "%" & Hex(Hex1) & "%" & Hex(Hex2)
            End If
        Next i
        URLEncoding = strReturn
    End Function

    Public Function URLDecode(ByVal enStr)
        Dim deStr As String = ""
        Dim c As Object, i As Object, ss As Object
        ' i is advanced inside the loop to skip the characters of an escape it has consumed, and
        ' Next then adds 1 more; "+" becomes a space, and any character that does not start a
        ' valid %XX is copied as is.
        For i = 1 To Len(enStr)
            c = Mid(enStr, i, 1)
            If c = "%" And isvalidhex(Mid(enStr, i, 3)) Then
                ss = HexValue(Mid(enStr, i + 1, 2))
                ' An escape under 128 is one ASCII character: "%41" gives "A", and i moves 2, so
                ' the loop resumes after all three characters.
                If ss < 128 Then
                    deStr = deStr & Chr(ss)
                    i = i + 2
                Else
                    If isvalidhex(Mid(enStr, i, 3)) Then
                        ' A high escape followed by a second %XX is read as one 16-bit code:
                        ' "%D6%D0" gives HexValue("D6D0") = 54992, which Chr turns into one
                        ' character, and i skips the other five characters.
                        If isvalidhex(Mid(enStr, i + 3, 3)) Then
                            ss = HexValue(Mid(enStr, i + 1, 2) & Mid(enStr, i + 4, 2))
                            deStr = deStr & Chr(ss)
                            i = i + 5
                        Else
                            ' With no second escape, the two hex digits are joined to the hex of
                            ' the next raw character's Asc code, and that character is consumed
                            ' too: "%D6A" becomes &HD641.
                            ss = HexValue(Mid(enStr, i + 1, 2) & Hex(Asc(Mid(enStr, i + 3, 1))))
                            deStr = deStr & Chr(ss)
                            i = i + 3
                        End If
                    Else
                        deStr = deStr & c
                    End If
                End If
            ElseIf c = "+" Then
                deStr = deStr & " "
            Else
                deStr = deStr & c
            End If
        Next
        Return deStr
    End Function

    ''' <summary>
    ''' Convert.ToInt32 with base 16 accepts either case and throws on any other character, so every
    ''' call here comes after an isvalidhex check or uses digits produced by Hex.
    ''' </summary>
    Private Function HexValue(ByVal digits As String) As Integer
        Return Convert.ToInt32(digits, 16)
    End Function

    Public Function isvalidhex(ByVal str As Object)
        Dim c As Char
        Dim ncheck As Object = True
        ' Uppercasing lets lowercase digits such as "%4f" pass. The result is True only for
        ' exactly three characters, "%" followed by two hex digits; near the end of a string Mid
        ' returns fewer than three, so a trailing "%4" is False.
        str = UCase(str)
        If (Len(str) <> 3) Then
            ncheck = False
        ElseIf (Left(str, 1) <> "%") Then
            ncheck = False
        Else
            c = Mid(str, 2, 1)
            If Not ((c >= "0" And c <= "9") Or (c >= "A" And c <= "F")) Then
                ncheck = False
            Else
                c = Mid(str, 3, 1)
                If Not ((c >= "0" And c <= "9") Or (c >= "A" And c <= "F")) Then ncheck = False
            End If
        End If
        Return ncheck
    End Function
    Public Function Calculate(ByVal expression As String)
        Dim TheType As String = "clsF"
        Dim TheMethod As String = "funCal"

        Dim sb As New StringBuilder
        ' The expression is pasted verbatim into the return statement of a one-method class, so it
        ' must be a complete VB expression: "2*(3+4)" compiles to return 2*(3+4), and the call
        ' returns 14.
        sb.Append("public   class   " & TheType & vbCrLf)
        sb.Append("         public  function " & TheMethod & "() as object" & vbCrLf)
        sb.Append("                 return   " & expression & vbCrLf)
        sb.Append("         end function" & vbCrLf)
        sb.Append("end class")

        Dim vbCodePer As New VBCodeProvider
        Dim objCompilerParameters As New CompilerParameters
        objCompilerParameters.GenerateExecutable = False
        ' With GenerateInMemory False, the compiler writes the assembly to a temporary file, which
        ' CompiledAssembly then loads.
        objCompilerParameters.GenerateInMemory = False
        Dim objCompiledAssembly As CompilerResults = vbCodePer.CompileAssemblyFromSource(objCompilerParameters, sb.ToString())

        Dim objAssembly As System.Reflection.Assembly
        objAssembly = objCompiledAssembly.CompiledAssembly
        Dim objClass As Object
        Dim objTypeMethod As MethodInfo
        Dim objArgs() As String
        ' The generated source declares no namespace, so CreateInstance finds clsF by its plain
        ' name; funCal takes no arguments, so Invoke is passed Nothing.
        objClass = objAssembly.CreateInstance(TheType)
        objTypeMethod = objClass.GetType().GetMethod(TheMethod)
        objArgs = Nothing
        Dim Return_Value As Object = objTypeMethod.Invoke(objClass, objArgs)
        System.GC.Collect()
        Return Return_Value
    End Function
    Public Function blnFileExist(ByVal strFile As String) As Boolean
        blnFileExist = File.Exists(strFile)
    End Function
    '建立目录。如果目录已存在，则不建立。
    Public Sub BulidFord(ByVal strPath As String)
        ' CreateDirectory also creates any missing parent folders, so a nested path works in one
        ' call.
        If Not IO.Directory.Exists(strPath) Then
            IO.Directory.CreateDirectory(strPath)
        End If
    End Sub
    '判定目录是否存在
    Public Function blnDirExist(ByVal strPath As String) As Boolean
        '所传参数带文件，去掉文件名
        Dim strTemp() As String = strPath.Split("\")
        ' The path is rebuilt from every segment but the last, each followed by "\", so
        ' "C:\a\b.txt" tests "C:\a\". A path with no "\" becomes "", which Directory.Exists
        ' reports as False.
        strPath = String.Empty
        For i As Int32 = 0 To strTemp.Length - 2
            strPath = strPath + strTemp(i) + "\"
        Next
        blnDirExist = IO.Directory.Exists(strPath)
    End Function

    Public Function writetext(ByVal path As String, ByVal opi As Integer, ByVal msg As String) As String
        Dim openWayNum As FileMode
        If path = "" Then Return "Fail"

        '文件写入的方式
        '1.追加
        '2.创建并写入

        '只读写访问将打开请求的文件并调整其指针　文件必须已存在
        '创建创建指定的文件　文件或关联的流可能已存在

        '打开打开指定的文件，问题详细信息没有关系　如果不存在该文件，则创建该文件
        '追加打开指定的文件，将指针调整到文件末尾，追加到文件末尾或在不读取的情况下可以创建新文件

        Select Case opi
            ' opi picks the FileMode: 1 appends, creating the file if needed; 3 opens an existing
            ' file and writes from its start without truncating, and fails if the file is absent;
            ' 2 and every other value create or truncate.
            Case 1
                openWayNum = FileMode.Append
            Case 2
                openWayNum = FileMode.Create
            Case 3
                openWayNum = FileMode.Open
            Case Else
                openWayNum = FileMode.Create
        End Select
        Try
            Dim fs As New FileStream(path, openWayNum)
            Dim objstreamwriter As New StreamWriter(fs)
            ' WriteLine puts a line break after msg, so each call leaves the file ending in a
            ' newline.
            objstreamwriter.WriteLine(msg)
            objstreamwriter.Close()
            objstreamwriter = Nothing
            fs.Close()
            fs = Nothing
            writetext = "OK"
        Catch ex As Exception
            ' Any exception, such as a missing file under mode 3, is reported as "Fail" instead of
            ' propagating.
            writetext = "Fail"
            ex = Nothing
        End Try
        openWayNum = Nothing
    End Function

    Public Function OrderStr(ByVal str As String) As String
        str = LCase(str)
        Dim nStr As String = ""
        Try
            ' Every character other than a-z, 0-9 and "-" becomes "|", so the words split apart:
            ' "Go Hello, hello!" becomes "go|hello||hello|".
            Dim pattern As String = "[^a-z0-9\-]"
            Dim r As New System.Text.RegularExpressions.Regex(LCase(pattern))
            str = r.Replace(str, "|")
            Dim sList As Array = Split(str, "|", , CompareMethod.Binary)
            Dim aList As New List(Of String)
            For Each s As String In sList
                aList.Add(s)
            Next
            ' Distinct drops repeats, and words of one or two characters, including the empty
            ' pieces, are left out; each kept word gets a leading comma, so the example gives
            ' ",hello".
            For Each word As String In aList.Distinct
                If Len(word) > 2 Then
                    nStr += "," & word
                End If
            Next
        Catch ex As Exception
        End Try
        ' Returns "" when no word is longer than two characters.
        Return nStr
    End Function

    Public Function Ping(ByVal host As String) As String
        Dim rValue As String
        Try
            Dim pinger As New System.Net.NetworkInformation.Ping
            Dim pingRplay As PingReply
            rValue = ""
            Dim pingOp As New PingOptions
            pingOp.DontFragment = True
            pingOp.Ttl = 64
            ' A 16-byte ASCII payload is sent four times with DontFragment and TTL 64, and each
            ' request waits up to 2000 ms.
            Dim data As String = "aaaaaaaaaaaaaaaa"
            Dim buf() As Byte
            buf = Encoding.ASCII.GetBytes(data)
            Dim i As Int16
            For i = 1 To 4
                pingRplay = pinger.Send(host, 2000, buf, pingOp)
                ' Each reply adds at most one line. A status other than Success,
                ' DestinationHostUnreachable or TimedOut adds nothing, so the result can have
                ' fewer than four lines or be empty.
                If pingRplay.Status = IPStatus.Success Then
                    rValue &= "Reply from " & host & " in " & pingRplay.RoundtripTime & " ms, ttl " & pingRplay.Options.Ttl & vbNewLine
                End If
                If pingRplay.Status = IPStatus.DestinationHostUnreachable Then
                    rValue &= "Destination Host Unreachable" + vbNewLine
                End If
                If pingRplay.Status = IPStatus.TimedOut Then
                    rValue &= "Reply timed out" + vbNewLine
                End If
            Next
            pinger.Dispose()
        Catch ex As Exception
            ' Any exception, such as a host name that cannot be resolved, replaces all output with
            ' "Ping error".
            Return "Ping error"
        End Try
        Return rValue
    End Function

    Public Function LabToId(ByVal name As String, ByVal str As String) As Integer
        ' Every occurrence of str is removed, case-sensitively, and the rest is converted to a
        ' number: LabToId("Lab12", "Lab") gives 12. A remainder that is not numeric throws.
        Dim vNum As String = Replace(name, str, "", 1, -1, CompareMethod.Binary)
        Return Int(vNum)
    End Function

    Public Function SaveAs(ByVal tit As String) As String
        Try
            Dim p As New SaveFileDialog()
            p.InitialDirectory = Application.StartupPath '应用软件的当前目录下
            'e.g  "Html files(*.htm)| *.htm | all   files   (*.*) | *.* " 
            p.Filter = "csv files (*.csv)|" '多种过滤类型
            p.RestoreDirectory = True '记忆上次目录
            p.Title = tit & " 保存为："
            p.DefaultExt = ".csv"
            ' The suggested file name is tit, then "_", then the 14-digit timestamp from
            ' checkTime.
            p.FileName = tit & "_" & checkTime()
            If p.ShowDialog() = DialogResult.OK Then
                ' OpenFile creates or truncates the chosen file, so the file exists and is empty
                ' when its path is returned.
                Dim s As Stream = p.OpenFile()
                s.Close()
                Return p.FileName
            Else
                ' Cancelling and any exception both return "".
                Return ""
            End If
        Catch oex As Exception
            oex = Nothing
            Return ""
        End Try
    End Function
    Public Function GetAs() As String
        Try
            Dim fd As New OpenFileDialog
            fd.InitialDirectory = Application.StartupPath '应用软件的当前目录下
            'e.g  "Html files(*.htm)| *.htm | all   files   (*.*) | *.* " 
            fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*" '多种过滤类型
            fd.FilterIndex = 2 '选择第二个过滤器 
            fd.RestoreDirectory = True '记忆上次目录
            If fd.ShowDialog() = DialogResult.OK Then
                Return fd.FileName
            Else
                Return ""
            End If
        Catch oex As Exception
            oex = Nothing
            Return ""
        End Try
    End Function

    Public Function ReplaceK(ByVal GetDoInp)
        ' Each Chinese keyword is replaced everywhere, case-sensitively, by its comma-separated
        ' expansion, so "数字,字母" becomes "0,1,2,…,9,a,b,…,z". Every expansion is pure ASCII, so no
        ' later step can match text that an earlier step produced.
        GetDoInp = Replace(GetDoInp, "数字", "0,1,2,3,4,5,6,7,8,9", 1, -1, CompareMethod.Binary)  '0-9
        GetDoInp = Replace(GetDoInp, "全部", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z,0,1,2,3,4,5,6,7,8,9,-", 1, -1, CompareMethod.Binary) 'a-z,0-9,-
        ' This keyword expands to the same 37 entries as 全部.
        GetDoInp = Replace(GetDoInp, "随机", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z,0,1,2,3,4,5,6,7,8,9,-", 1, -1, CompareMethod.Binary) 'a-z,0-9,-
        GetDoInp = Replace(GetDoInp, "字母", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z", 1, -1, CompareMethod.Binary) 'a-z
        GetDoInp = Replace(GetDoInp, "声母", "b,p,m,f,d,t,n,l,g,k,h,j,q,x,z,c,s,r,zh,ch,sh", 1, -1, CompareMethod.Binary) '声母
        GetDoInp = Replace(GetDoInp, "韵母", "a,o,e,i,u,v,ai,ei,ui,ao,ou,iu,ie,ve,er,an,en,in,un,ang,eng,ing,ong,ian", 1, -1, CompareMethod.Binary) '韵母
        GetDoInp = Replace(GetDoInp, "两位单拼", "ai,an,ao,ba,bi,bo,bu,ca,ce,ci,cu,da,de,di,du,en,er,fa,fo,fu,ga,ge,gu,ha,he,hu,ji,ju,ka,ke,ku,la,le,li,lo,lu,lv,ma,me,mi,mo,mu,na,ne,ni,nu,nv,ou,pa,pi,po,pu,qi,qu,re,ri,ru,sa,se,si,su,ta,te,ti,tu,wa,wo,wu,xi,xu,ya,ye,yi,yo,yu,za,ze,zi,zu", 1, -1, CompareMethod.Binary) '两位单拼
        GetDoInp = Replace(GetDoInp, "三位单拼", "ang,bai,ban,bao,bei,ben,bie,bin,cai,can,cao,cen,cha,che,chi,chu,cou,cui,cun,cuo,dai,dan,dao,dei,den,dia,die,diu,dou,dui,dun,duo,eng,fan,fei,fen,fou,gai,gan,gao,gei,gen,gou,gua,gui,gun,guo,hai,han,hao,hei,hen,hou,hua,hui,hun,huo,jia,jie,jin,jiu,jue,kai,kan,kao,ken,kou,kua,kui,kun,kuo,lai,lan,lao,lei,lia,lie,lin,liu,lou,lun,luo,lve,mai,man,mao,mei,men,mie,min,miu,mou,nai,nan,nao,nei,nen,nie,nin,niu,nou,nun,nuo,nve,pai,pan,pao,pei,pen,pie,pin,pou,qia,qie,qin,qiu,que,qun,ran,rao,ren,rou,rua,rui,run,ruo,sai,san,sao,sen,sha,she,shi,shu,sou,sui,sun,suo,tai,tan,tao,tei,tie,tou,tui,tun,tuo,wai,wan,wei,wen,xia,xie,xin,xiu,xue,xun,yan,yao,yin,you,yue,yun,zai,zan,zao,zei,zen,zha,zhe,zhi,zhu,zou,zui,zun,zuo", 1, -1, CompareMethod.Binary) '三位单拼
        GetDoInp = Replace(GetDoInp, "四位单拼", "bang,beng,bian,biao,bing,cang,ceng,chai,chan,chao,chen,chou,chua,chui,chun,chuo,cong,cuan,dang,deng,dian,diao,ding,dong,duan,fang,feng,fiao,gang,geng,gong,guai,guan,hang,heng,hong,huai,huan,jian,jiao,jing,juan,kang,keng,kong,kuai,kuan,lang,leng,lian,liao,ling,long,luan,mang,meng,mian,miao,ming,nang,neng,nian,niao,ning,nong,nuan,pang,peng,pian,piao,ping,qian,qiao,qing,quan,rang,reng,rong,ruan,sang,seng,shai,shan,shao,shei,shen,shou,shua,shui,shun,shuo,song,suan,tang,teng,tian,tiao,ting,tong,tuan,wang,weng,xian,xiao,xing,xuan,yang,ying,yong,yuan,zang,zeng,zhai,zhan,zhao,zhei,zhen,zhou,zhua,zhui,zhun,zhuo,zong,zuan", 1, -1, CompareMethod.Binary) '四位单拼
        Return GetDoInp
    End Function

    Public Function ThisReplaceStr(ByVal str As String)
        Dim rStr As String = str
        ' Full-width commas, "|" and spaces all become ",", runs of commas collapse to one, and a
        ' single leading comma and a single trailing comma are cut: " a，b||c " becomes "a,b,c".
        rStr = Replace(rStr, "，", ",", 1, -1, CompareMethod.Binary)
        rStr = Replace(rStr, "|", ",", 1, -1, CompareMethod.Binary)
        rStr = Replace(rStr, " ", ",", 1, -1, CompareMethod.Binary)
        ' The loop is needed because one Replace pass turns ",,," into ",,", not ",".
        While InStr(rStr, ",,", CompareMethod.Binary) <> 0
            rStr = Replace(rStr, ",,", ",", 1, -1, CompareMethod.Binary)
        End While

        If Left(rStr, 1) = "," Then rStr = Right(rStr, Len(rStr) - 1)
        If Right(rStr, 1) = "," Then rStr = Left(rStr, Len(rStr) - 1)
        Return rStr
    End Function

    ''' <summary>
    ''' MD5,
    ''' 16位明文,
    ''' 32位明文
    ''' </summary>
    ''' <param name="strSource">保存的内容</param>
    ''' <param name="Code">是真确类型</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MD5Y(ByVal strSource As String, ByVal Code As Int16) As String
        Dim strResult As String
        '定义一个byte数组储存密码
        Dim bytePassword() As Byte = New ASCIIEncoding().GetBytes(strSource)
        Dim bytePassword2() As Byte = (CType(System.Security.Cryptography.CryptoConfig.CreateFromName("MD5"), HashAlgorithm)).ComputeHash(bytePassword)
        strResult = ""
        Select Case Code
            Case 16
                ' 16 takes the middle eight bytes, 4 to 11, as 16 hex characters; 32 and every
                ' other Code give all 16 bytes as 32 characters.
                For i As Integer = 4 To 11
                    ' Hex drops leading zeros and uses upper case, so byte 10 gives "A", which is
                    ' padded and lowered to "0a".
                    strResult = strResult & Hex(bytePassword2(i)).PadLeft(2, CChar("0")).ToLower
                Next
            Case 32
                For i As Integer = 0 To 15
                    strResult = strResult & Hex(bytePassword2(i)).PadLeft(2, CChar("0")).ToLower
                Next
            Case Else
                For i As Integer = 0 To 15
                    strResult = strResult & Hex(bytePassword2(i)).PadLeft(2, CChar("0")).ToLower
                Next
        End Select
        Return strResult
    End Function

    Public Function checkTime()

        Dim t As Date = Now
        ' Builds yyyyMMddHHmmss from the local time. Right("00" & n, 2) pads each part to two
        ' digits, so 5 becomes "05", and Hour runs 0 to 23, so a four-digit year gives 14
        ' characters.
        Return Year(t) & Right("00" & Month(t), 2) &
                    Right("00" & DateAndTime.Day(t), 2) &
                    Right("00" & Hour(t), 2) &
                    Right("00" & Minute(t), 2) &
                    Right("00" & Second(t), 2)

    End Function


    Public Sub TopMostForm(ByVal Forms As Form)
        Forms.TopMost = True
    End Sub

    Public Sub OpenUrl(ByVal Str As String)
        ' Process.Start with a bare string hands it to the shell, so a URL opens in its default
        ' handler.
        System.Diagnostics.Process.Start(Str)
    End Sub

    ''' <summary>
    ''' 判断坐标是否在区域内
    ''' </summary>
    ''' <param name="xy"></param>
    ''' <param name="rec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InRect(ByVal xy As Point, ByVal rec As Rectangle) As Boolean
        Dim InChk As Boolean = False
        ' All comparisons are strict, so points on the edges count as outside: for a rectangle at
        ' X 10 with Width 20, X 11 to 29 is inside, while 10 and 30 are not.
        If xy.X > rec.X And xy.X < rec.X + rec.Width And xy.Y > rec.Y And xy.Y < rec.Y + rec.Height Then
            InChk = True
        End If
        Return InChk
    End Function

    Public Function StrWidth(ByVal str As String) As Integer
        Try
            ' The bitmap only supplies a Graphics to measure with; its 200×20 size does not cap
            ' the measured width.
            Dim Bmp As New Bitmap(200, 20)
            Dim Graphic As Graphics = Graphics.FromImage(Bmp)
            Dim SiZe As SizeF
            Dim wiild As Integer
            Dim Font As New Font("", 9)
            SiZe = Graphic.MeasureString(str, Font)
            ' CInt rounds the fractional width to the nearest integer; any exception in the
            ' measurement returns 0.
            wiild = CInt(SiZe.Width)
            Graphic.Dispose()
            Font.Dispose()
            Bmp.Dispose()
            Return wiild
        Catch oex As Exception
            Return 0
        End Try
    End Function
End Module
