Imports System.IO
Imports System.IO.Directory
Imports System.Linq
Imports System.Text

Module PublicFn
    ''' <summary>
    ''' Each keyword becomes a comma-separated list of single characters or pinyin syllables, so
    ''' "数字,字母" gives the ten digits and then the 26 letters; "全部" and "随机" give the same list, and
    ''' because every replacement text is plain ASCII, a later keyword can never match text inserted
    ''' by an earlier one.
    ''' </summary>
    Public Function ReplaceK(ByVal GetDoInp)
        GetDoInp = Replace(GetDoInp, "数字", "0,1,2,3,4,5,6,7,8,9")
        GetDoInp = Replace(GetDoInp, "全部", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z,0,1,2,3,4,5,6,7,8,9,-")
        GetDoInp = Replace(GetDoInp, "随机", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z,0,1,2,3,4,5,6,7,8,9,-")
        GetDoInp = Replace(GetDoInp, "字母", "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z")
        GetDoInp = Replace(GetDoInp, "声母", "b,p,m,f,d,t,n,l,g,k,h,j,q,x,z,c,s,r,zh,ch,sh")
        GetDoInp = Replace(GetDoInp, "韵母", "a,o,e,i,u,v,ai,ei,ui,ao,ou,iu,ie,ve,er,an,en,in,un,ang,eng,ing,ong,ian")
        GetDoInp = Replace(GetDoInp, "两位单拼", "ai,an,ao,ba,bi,bo,bu,ca,ce,ci,cu,da,de,di,du,en,er,fa,fo,fu,ga,ge,gu,ha,he,hu,ji,ju,ka,ke,ku,la,le,li,lo,lu,lv,ma,me,mi,mo,mu,na,ne,ni,nu,nv,ou,pa,pi,po,pu,qi,qu,re,ri,ru,sa,se,si,su,ta,te,ti,tu,wa,wo,wu,xi,xu,ya,ye,yi,yo,yu,za,ze,zi,zu")
        GetDoInp = Replace(GetDoInp, "三位单拼", "ang,bai,ban,bao,bei,ben,bie,bin,cai,can,cao,cen,cha,che,chi,chu,cou,cui,cun,cuo,dai,dan,dao,dei,den,dia,die,diu,dou,dui,dun,duo,eng,fan,fei,fen,fou,gai,gan,gao,gei,gen,gou,gua,gui,gun,guo,hai,han,hao,hei,hen,hou,hua,hui,hun,huo,jia,jie,jin,jiu,jue,kai,kan,kao,ken,kou,kua,kui,kun,kuo,lai,lan,lao,lei,lia,lie,lin,liu,lou,lun,luo,lve,mai,man,mao,mei,men,mie,min,miu,mou,nai,nan,nao,nei,nen,nie,nin,niu,nou,nun,nuo,nve,pai,pan,pao,pei,pen,pie,pin,pou,qia,qie,qin,qiu,que,qun,ran,rao,ren,rou,rua,rui,run,ruo,sai,san,sao,sen,sha,she,shi,shu,sou,sui,sun,suo,tai,tan,tao,tei,tie,tou,tui,tun,tuo,wai,wan,wei,wen,xia,xie,xin,xiu,xue,xun,yan,yao,yin,you,yue,yun,zai,zan,zao,zei,zen,zha,zhe,zhi,zhu,zou,zui,zun,zuo")
        GetDoInp = Replace(GetDoInp, "四位单拼", "bang,beng,bian,biao,bing,cang,ceng,chai,chan,chao,chen,chou,chua,chui,chun,chuo,cong,cuan,dang,deng,dian,diao,ding,dong,duan,fang,feng,fiao,gang,geng,gong,guai,guan,hang,heng,hong,huai,huan,jian,jiao,jing,juan,kang,keng,kong,kuai,kuan,lang,leng,lian,liao,ling,long,luan,mang,meng,mian,miao,ming,nang,neng,nian,niao,ning,nong,nuan,pang,peng,pian,piao,ping,qian,qiao,qing,quan,rang,reng,rong,ruan,sang,seng,shai,shan,shao,shei,shen,shou,shua,shui,shun,shuo,song,suan,tang,teng,tian,tiao,ting,tong,tuan,wang,weng,xian,xiao,xing,xuan,yang,ying,yong,yuan,zang,zeng,zhai,zhan,zhao,zhei,zhen,zhou,zhua,zhui,zhun,zhuo,zong,zuan")
        GetDoInp = Replace(GetDoInp, "五位单拼", "biang,piang,miang,niang,liang,jiang,qiang,xiang,zhang,chang,shang,jiong,qiong,xiong,zhong,chong,zheng,cheng,sheng")
        Return GetDoInp
    End Function

    ''' <summary>
    ''' Builds a fixed-width 14-digit stamp of year, month, day, hour, minute and second; each part
    ''' after the year is padded with "00" and cut to two characters, so month 3 becomes "03".
    ''' </summary>
    Public Function checkTime()
        Dim t As Date = Now()
        Return Year(t) & Right("00" & Month(t), 2) & Right("00" & Day(t), 2) & Right("00" & Hour(t), 2) & Right("00" & Minute(t), 2) & Right("00" & Second(t), 2)
    End Function

    ''' <summary>
    ''' Returns the 32-character MD5 hex of a fixed phrase, so every call gives the same value.
    ''' </summary>
    Public Function GetLove()
        Return MD5Y("SECRET_PHRASE_PLACEHOLDER", 32)
    End Function

    ''' <summary>
    ''' The text is turned into bytes with ASCIIEncoding before hashing, so characters outside ASCII
    ''' become "?" and different non-ASCII inputs can hash alike; Code 16 takes the middle bytes 4
    ''' to 11 (hex characters 9 to 24 of the full form), and any other Code gives all 32.
    ''' </summary>
    Public Function MD5Y(ByVal strSource As String, ByVal Code As Short) As String
        '可以调用程序根据不同参数生成新密码’Code 参数可以为 16（16位小写），32（32位小写）和其它
        Dim md5Result As New System.Text.ASCIIEncoding
        Dim md5Byte As Byte() = md5Result.GetBytes(strSource)
        md5Byte = System.Security.Cryptography.CryptoConfig.CreateFromName("MD5").ComputeHash(md5Byte)
        MD5Y = ""
        Select Case Code
            Case 16
                For i = 4 To 11
                    ' Hex drops leading zeros, so PadLeft keeps each byte at two digits: byte 10
                    ' gives "A" and then "0a".
                    MD5Y = MD5Y & Hex(md5Byte(i)).PadLeft(2, "0").ToLower
                Next
            Case 32
                For i = 0 To 15
                    MD5Y = MD5Y & Hex(md5Byte(i)).PadLeft(2, "0").ToLower
                Next
            Case Else
                For i = 0 To 15
                    MD5Y = MD5Y & Hex(md5Byte(i)).PadLeft(2, "0").ToLower
                Next
        End Select
    End Function

    ''' <summary>
    ''' Returns the folder's files newest-written first as "|name,creation time" pairs, with ".csv"
    ''' and ".txt" removed from the names; the leading "|" makes a split's first element empty, and
    ''' any error, such as a missing folder, returns "".
    ''' </summary>
    Public Function GetAllFile(ByVal path As String)
        Try
            Dim allFiles As String = ""
            '获取文件时间
            Dim dirInfo As DirectoryInfo = New DirectoryInfo(path)
            Dim fs As List(Of FileInfo) = New List(Of FileInfo)
            For Each file As FileInfo In dirInfo.GetFiles()
                fs.Add(file)
            Next
            Dim query = From file In fs Order By file.LastWriteTime Descending Select file
            Dim files As List(Of FileInfo) = query.ToList()
            For Each file As FileInfo In files
                allFiles = allFiles & "|" & Replace(Replace(file.Name, ".csv", ""), ".txt", "") & "," & file.CreationTime()
            Next
            Return allFiles
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '判断目录是否存在
    Public Function blnDirExist(ByVal strPath As String) As Boolean
        '将路径转换成数组
        Dim myStr() As String = strPath.Split("\")
        '将数组中的元素放到一个字符串中
        strPath = String.Empty
        ' Stops before the last segment, so "C:\a\f.txt" checks "C:\a\", the folder that would
        ' hold the file.
        For i As Integer = 0 To myStr.Length - 2
            strPath = strPath & myStr(i) & "\"
        Next
        '判断文件夹是否存在
        Return Directory.Exists(strPath)
    End Function

    '创建文件夹
    Public Sub BulidFord(ByVal strPath As String)
        If Not Directory.Exists(strPath) Then
            Directory.CreateDirectory(strPath)
        End If
    End Sub

    '判断文件是否存在
    Public Function blnFileExist(ByVal strFile As String) As Boolean
        '判断文件是否存在
        Return File.Exists(strFile)
    End Function

    ''' <summary>
    ''' Characters whose Asc code is below &amp;HFF are copied unchanged, so spaces and "&amp;" are
    ''' not escaped; other characters are written as two %XX groups built from their Asc code.
    ''' </summary>
    Public Function URLEncoding(ByVal vstrIn)
        '定义返回字符串，初始为空
        Dim strReturn = ""
        '循环变量
        Dim i As Integer
        For i = 1 To Len(vstrIn)
            '取得一个字符
            Dim ThisChr As Char = Mid(vstrIn, i, 1)
            '判断，如果不是单字节字符，则加%，然后把16进制形式附于其后
            If Math.Abs(Asc(ThisChr)) < &HFF Then
                strReturn = strReturn & ThisChr
            Else
                Dim intAsc = Asc(ThisChr)
                ' Asc returns double-byte codes as negative numbers, and adding 65536 brings them
                ' into the range 0 to 65535.
                If intAsc < 0 Then intAsc = intAsc + 65536
                Dim myHex1 As Integer, myHex2 As Integer
                myHex1 = (intAsc And &HFF00) \ 255
                myHex2 = intAsc And &HFF
                strReturn = strReturn & "%" & Hex(myHex1) & "%" & Hex(myHex2)
            End If
        Next
        URLEncoding = strReturn
    End Function

    ''' <summary>
    ''' Reverses URLEncoding: "+" becomes a space, "%41" gives "A", and an escape of &amp;H80 or
    ''' more is joined with the next escape into one two-byte code for Chr.
    ''' </summary>
    Public Function URLDecode(ByVal enStr)
        Dim deStr As String = ""
        Dim c
        Dim i
        Dim v
        For i = 1 To Len(enStr)
            c = Mid(enStr, i, 1)
            If c = "%" And isvalidhex(Mid(enStr, i, 3)) Then
                v = CInt("&h" & Mid(enStr, i + 1, 2))
                If v < &H80 Then
                    deStr = deStr & Chr(v)
                    ' Skips the two hex digits; the loop's Next then moves past the whole escape.
                    i = i + 2
                ElseIf isvalidhex(Mid(enStr, i, 3)) Then
                    If isvalidhex(Mid(enStr, i + 3, 3)) Then
                        v = CInt("&h" & Mid(enStr, i + 1, 2) & Mid(enStr, i + 4, 2))
                        deStr = deStr & Chr(v)
                        ' Skips the five characters "XX%YY" that follow the "%".
                        i = i + 5
                    Else
                        ' When no second escape follows, the next literal character's code becomes
                        ' the low byte: "%B0a" gives &HB061, and i moves past "B0a".
                        v = CInt("&h" & Mid(enStr, i + 1, 2) & Hex(Asc(Mid(enStr, i + 3, 1))))
                        deStr = deStr & Chr(v)
                        i = i + 3
                    End If
                Else
                    deStr = deStr & c
                End If
            ElseIf c = "+" Then
                deStr = deStr & " "
            Else
                deStr = deStr & c
            End If
        Next
        URLDecode = deStr
    End Function

    ''' <summary>
    ''' True only for exactly three characters, a "%" followed by two hex digits of either case; a
    ''' truncated escape at the end of the text fails the length test, and "%4G" fails the digit
    ''' test.
    ''' </summary>
    Public Function isvalidhex(ByVal str)
        Dim c As Char
        isvalidhex = True
        str = UCase(str)
        If Len(str) <> 3 Then
            isvalidhex = False
            Exit Function
        End If
        If Not Left(str, 1) = "%" Then
            isvalidhex = False
            Exit Function
        End If
        c = Mid(str, 2, 1)
        If Not ((c >= "0" And c <= "9") Or (c >= "A" And c <= "F")) Then isvalidhex = False : Exit Function
        c = Mid(str, 3, 1)
        If Not ((c >= "0" And c <= "9") Or (c >= "A" And c <= "F")) Then isvalidhex = False : Exit Function
    End Function


    ''' <summary>
    ''' Wraps the expression in the source of a small VB class, compiles it with VBCodeProvider,
    ''' creates an instance through reflection and returns whatever funCal returns, so "1+2*3" gives
    ''' 7.
    ''' </summary>
    Public Function Calculate(ByVal expression As String)
        Dim className As String = "clsF"
        Dim methodName As String = "funCal"
        Dim sbCode As StringBuilder = New StringBuilder
        sbCode.Append("public   class   " + className + vbCrLf)
        sbCode.Append("         public  function " & methodName & "() as object" & vbCrLf)
        sbCode.Append("                 return   " & expression & vbCrLf)
        sbCode.Append("         end function" & vbCrLf)
        sbCode.Append("end class")

        ' 创建编译传递CodeDom类实现
        Dim myVban As Microsoft.VisualBasic.VBCodeProvider
        myVban = New Microsoft.VisualBasic.VBCodeProvider()

        ' 编译参数设置
        Dim options As System.CodeDom.Compiler.CompilerParameters
        options = New System.CodeDom.Compiler.CompilerParameters()
        options.GenerateExecutable = False
        ' With GenerateInMemory False, the compiled assembly goes to a file instead of staying
        ' only in memory.
        options.GenerateInMemory = False

        ' 编译
        Dim result As System.CodeDom.Compiler.CompilerResults
        result = myVban.CompileAssemblyFromSource(options, sbCode.ToString)

        ' 实现程序集
        Dim asm As System.Reflection.Assembly
        asm = result.CompiledAssembly

        ' 根据类名创建对象
        Dim o As Object
        o = asm.CreateInstance(className)

        ' 创建的类作为一个类型
        Dim t As System.Type
        t = o.GetType

        ' 根据函数名取得方法
        Dim m As System.Reflection.MethodInfo
        m = t.GetMethod(methodName)

        ' 执行实例的功能
        Dim obj() As String = Nothing
        ' Nothing as the argument array matches funCal, which takes no parameters.
        Dim MyReturn = m.Invoke(o, obj)
        GC.Collect()
        Return MyReturn
    End Function

    '写入debug
    Public Sub MyDebug(file As String, str As String)
        ' WriteFile runs on a pool thread, so MyDebug returns before anything is written, and the
        ' order of several queued writes to one file is not fixed.
        Dim fileIO As New Text(file, str)
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf fileIO.WriteFile)
    End Sub
End Module
