' Sends one HTTP request to a stored URL with a stored parameter string and reports the response
' body through the MyEvents event, tagged with a label the caller chooses. The constructor keeps
' the label, URL and parameters. GetHttp appends the parameters as a query string, while PostHttp
' and NewPostHttp send them as a form-encoded body. Each call blocks until the response has been
' read and then raises the event synchronously. The GET and first POST helpers report a short
' error text in place of the body, whereas NewPost lets exceptions escape, so no event is raised.
Imports System
Imports System.Net
Imports System.Text
Imports System.IO

Public Class HttpPostGet
    Private NowUrl As String = ""
    Private NowPar As String = ""
    Private NowLab As String = ""

    ''' <summary>
    ''' Raised after each GetHttp, PostHttp or NewPostHttp call that returns. Lab echoes the
    ''' constructor label so one handler can tell instances apart, and reslut carries the body or an
    ''' error text.
    ''' </summary>
    Public Event MyEvents(ByVal Lab As String, ByVal reslut As String)

    ''' <summary>
    ''' The three values are kept for the object's lifetime, so each public method can be called
    ''' again and resends the same request.
    ''' </summary>
    Public Sub New(ByVal lab As String, ByVal url As String, ByVal para As String)
        NowUrl = url
        NowPar = para
        NowLab = lab
    End Sub
    Public Sub GetHttp()
        Dim tmpurl As String
        ' A "?" is always inserted, so NowPar must already be query-encoded; an empty NowPar gives
        ' a URL ending in "?".
        tmpurl = NowUrl & "?" & NowPar
        Dim reslut = httpsend_get(tmpurl)
        RaiseEvent MyEvents(NowLab, reslut)
    End Sub
    Public Sub PostHttp()
        Dim reslut = http_post(NowUrl, NowPar)
        RaiseEvent MyEvents(NowLab, reslut)
    End Sub
    Public Sub NewPostHttp()
        Dim reslut As String = NewPost(NowUrl, NowPar)
        RaiseEvent MyEvents(NowLab, reslut)
    End Sub
#Region "小区环境模块 http的GET方法"
    ''' <summary>
    ''' Reads the whole response with the system ANSI code page. Any WebException, including HTTP
    ''' error statuses and timeouts, returns "Server Error"; other exceptions return "App Error".
    ''' </summary>
    Private Function httpsend_get(ByVal geturl As String) As String
        Dim _back As String
        Try
            Dim httprequest As HttpWebRequest
            Dim httpresponse As HttpWebResponse
            Dim requeststream As Stream
            Dim webReq As WebRequest
            Dim webResp As WebResponse
            Dim reader As StreamReader

            webReq = WebRequest.Create(geturl)
            httprequest = CType(webReq, HttpWebRequest)


            httprequest.KeepAlive = True
            httprequest.Timeout = 300000 '等待时间5分钟
            httprequest.Method = "GET"

            webResp = httprequest.GetResponse
            httpresponse = CType(webResp, HttpWebResponse)

            requeststream = httpresponse.GetResponseStream

            reader = New StreamReader(requeststream, Encoding.Default)
            _back = reader.ReadToEnd

            httpsend_get = _back
            reader.Close()
            requeststream.Close()
            webResp.Close()
            ' When an exception is thrown, these closes and the Abort are skipped.
            webReq.Abort()
        Catch exweb As System.Net.WebException
            httpsend_get = "Server Error" '返回错误信息
        Catch ex As Exception
            httpsend_get = "App Error" '返回错误信息
        End Try

    End Function
#End Region

#Region "HTTPPOST方法"
    ''' <summary>
    ''' Follows the same steps as the GET helper, but a WebException returns the exception's own
    ''' message rather than a fixed string.
    ''' </summary>
    Private Function http_post(ByVal geturl As String, ByVal postText As String) As String
        ' Http Post Data
        Dim httpres As String
        Try
            Dim objHttpRequest As HttpWebRequest
            Dim objHttpResponse As HttpWebResponse
            Dim formData As String
            Dim webReq As WebRequest
            Dim webResp As WebResponse
            Dim RequestStream As Stream
            Dim reader As StreamReader

            webReq = WebRequest.Create(geturl)
            objHttpRequest = CType(webReq, HttpWebRequest)

            objHttpRequest.KeepAlive = True
            ' 3000000 ms is fifty minutes, ten times the GET timeout.
            objHttpRequest.Timeout = 3000000
            objHttpRequest.Method = "POST"
            formData = URLEncoding(postText)
            Dim encoder As ASCIIEncoding = New ASCIIEncoding
            Dim data() As Byte = encoder.GetBytes(formData)

            objHttpRequest.ContentType = "application/x-www-form-urlencoded"
            ' ASCIIEncoding yields one byte per character, so formData.Length equals data.Length.
            objHttpRequest.ContentLength = formData.Length
            Dim reqstream As Stream = objHttpRequest.GetRequestStream
            reqstream.Write(data, 0, data.Length)
            reqstream.Close()

            webResp = objHttpRequest.GetResponse
            objHttpResponse = CType(webResp, HttpWebResponse)
            RequestStream = objHttpResponse.GetResponseStream
            reader = New StreamReader(RequestStream, Encoding.Default)
            httpres = reader.ReadToEnd

            http_post = httpres
            reader.Close()
            RequestStream.Close()
            webResp.Close()
            webReq.Abort()
        Catch ex As System.Net.WebException
            Return ex.Message
        Catch ex As Exception
            http_post = "App Error" '返回错误信息
        End Try
    End Function
#End Region


#Region "HTTPPOST方法"
    ''' <summary>
    ''' Unlike http_post, this sends postText without escaping and has no error handling, so a
    ''' failure propagates out of NewPostHttp before the event is raised. The body is decoded as
    ''' BIG5 whatever charset the server declares.
    ''' </summary>
    Private Function NewPost(ByVal geturl As String, ByVal postText As String)
        Dim requestUri As New Uri(geturl)
        '创建新的HttpWebRequest  
        Dim httpReq As HttpWebRequest = DirectCast(WebRequest.[Create](requestUri), HttpWebRequest)
        '设置请求方法  
        httpReq.Method = "POST"
        '设置内容类型  
        httpReq.ContentType = "application/x-www-form-urlencoded"
        '把字符串转换为字节  
        Dim requestBytes As Byte() = Encoding.ASCII.GetBytes(postText)
        '设置请求ContentLength  
        httpReq.ContentLength = requestBytes.Length
        '获取流  
        Dim requestStream As Stream = httpReq.GetRequestStream()

        requestStream.Write(requestBytes, 0, requestBytes.Length)
        requestStream.Close()

        Dim httpRes As HttpWebResponse = DirectCast(httpReq.GetResponse(), HttpWebResponse)
        Dim sr As New StreamReader(httpRes.GetResponseStream(), Encoding.GetEncoding("BIG5"))

        Dim html As String = sr.ReadToEnd()


        httpRes.Close()
        Return html

    End Function
#End Region

#Region "URL编码"
    ''' <summary>
    ''' A character whose Asc value has a magnitude below 255 is copied unchanged, including spaces
    ''' and "&amp;". Any other character becomes two %XX escapes built from its two-byte system code
    ''' page value.
    ''' </summary>
    Private Function URLEncoding(ByVal vstrIn) As String
        Dim i, intAsc, intAsc1, intAsc2 As Integer
        Dim strReturn As String
        Dim vstrIn1 As String
        strReturn = ""
        For i = 1 To Len(vstrIn)
            vstrIn1 = Mid(vstrIn, i, 1)

            If Math.Abs(Asc(vstrIn1)) < 255 Then
                strReturn = strReturn & vstrIn1
            Else
                intAsc = Asc(vstrIn1)
                ' Asc returns negative values for some double-byte characters, and adding 65536
                ' maps them to the unsigned 16-bit value.
                If intAsc < 0 Then intAsc = intAsc + 65536
                ' Example: intAsc &HB0A1 gives (&HB000)\255 = 176 = &HB0, and intAsc2 is &HA1,
                ' which produces "%B0%A1".
                intAsc1 = (intAsc And 65280) \ 255
                intAsc2 = intAsc And 255

                strReturn = strReturn & "%" & Hex(intAsc1) & "%" & Hex(intAsc2)
            End If
        Next
        URLEncoding = strReturn
    End Function
#End Region

#Region "UTF8编码转GB2312"
    ''' <summary>
    ''' When at least eight characters follow a "%", the nine-character run (three %XX groups) goes
    ''' to ConvChinese and is skipped. A shorter tail is copied literally.
    ''' </summary>
    Private Function UTF2GB(ByVal UTFStr As String) As String
        Dim i
        Dim UTFStr1 As String
        UTFStr1 = ""
        For i = 1 To Len(UTFStr)
            If Mid(UTFStr, i, 1) = "%" Then
                If Len(UTFStr) >= i + 8 Then

                    UTFStr1 = UTFStr1 & ConvChinese(Mid(UTFStr, i, 9))
                    i = i + 8

                Else
                    UTFStr1 = UTFStr1 & Mid(UTFStr, i, 1)
                End If
            Else
                UTFStr1 = UTFStr1 & Mid(UTFStr, i, 1)
            End If
        Next
        UTF2GB = UTFStr1
    End Function
    ''' <summary>
    ''' Expands each hex pair to eight binary digits. For each lead byte it finds the first 0 to
    ''' learn how many bytes the character uses, then strips that prefix and the two-bit prefix of
    ''' each following byte and joins the remaining bits. Example: "%E4%B8%AD" gives 11100100,
    ''' 10111000 and 10101101. The first 0 is at position 4, so three bytes are used, leaving 0100 +
    ''' 111000 + 101101. c2to16 groups these as 4E2D, and ChrW turns that into one character.
    ''' </summary>
    Private Function ConvChinese(ByVal x) As String
        Dim i, j As Integer, varHex
        Dim strReturn As String
        strReturn = ""
        Dim tarint() As String
        tarint = Split(Mid(x, 2), "%")
        Dim varHex1
        For i = 0 To UBound(tarint)
            tarint(i) = c16to2(tarint(i))
        Next
        For i = 0 To UBound(tarint) - 1
            varHex = InStr(tarint(i), "0")
            varHex1 = ""
            For j = 1 To varHex - 1
                If j = 1 Then
                    tarint(i) = Right(tarint(i), Len(tarint(i)) - varHex)
                    varHex1 = varHex1 & tarint(i)
                Else
                    ' Advancing i here consumes continuation bytes, so the outer loop resumes
                    ' after the last byte of this character.
                    i = i + 1
                    tarint(i) = Right(tarint(i), Len(tarint(i)) - 2)
                    varHex1 = varHex1 & tarint(i)
                End If
            Next
            ' Four hex digits (16 bits) go through ChrW; shorter results go through Chr, which
            ' uses the system code page.
            If Len(c2to16(varHex1)) = 4 Then
                strReturn = strReturn & ChrW(Int("&H" & c2to16(varHex1)))
            Else
                strReturn = strReturn & Chr(Int("&H" & c2to16(varHex1)))
            End If
        Next
        ConvChinese = strReturn
    End Function
    ''' <summary>
    ''' Converts four binary digits at a time from the left into one hex digit, so the input length
    ''' should be a multiple of four.
    ''' </summary>
    Private Function c2to16(ByVal x) As String
        Dim i As Integer
        Dim strReturn As String
        strReturn = ""
        For i = 1 To Len(x) Step 4
            strReturn = strReturn & Hex(c2to10(Mid(x, i, 4)))
        Next
        c2to16 = strReturn
    End Function
    ''' <summary>
    ''' Adds 2^i for each "1", counting i from the rightmost digit, so "1101" gives 8 + 4 + 1 = 13.
    ''' The ^ operator makes the sum a Double.
    ''' </summary>
    Private Function c2to10(ByVal x)
        Dim i As Integer
        Dim varReturn
        varReturn = 0
        If x = "0" Then
            Return varReturn
        End If
        For i = 0 To Len(x) - 1
            If Mid(x, Len(x) - i, 1) = "1" Then
                varReturn = varReturn + 2 ^ i
            End If
        Next
        c2to10 = varReturn
    End Function
    ''' <summary>
    ''' Each hex digit becomes four binary digits left-padded with zeros, so "B8" gives "1011" +
    ''' "1000" = "10111000".
    ''' </summary>
    Private Function c16to2(ByVal x)
        Dim i As Integer
        Dim varReturn
        Dim strReturn As String
        strReturn = ""

        For i = 1 To Len(Trim(x))
            varReturn = c10to2(CInt(Int("&h" & Mid(x, i, 1))))
            Do While Len(varReturn) < 4
                varReturn = "0" & varReturn
            Loop
            strReturn = strReturn & varReturn
        Next
        c16to2 = strReturn
    End Function
    ''' <summary>
    ''' Finds the smallest i with |x| &lt; 2^i and then emits i bits from the highest down. For
    ''' example, 5 stops at i = 3 (5 &lt; 8) and yields "101". An input of 0 yields "0", and a
    ''' negative input gets a leading "-".
    ''' </summary>
    Private Function c10to2(ByVal x)
        Dim i As Integer
        Dim j
        Dim varMath
        Dim varReturn
        Dim strReturn As String
        varMath = Math.Sign(x)
        strReturn = ""
        x = Math.Abs(x)

        i = 1
        Do
            If x < 2 ^ i Then
                Exit Do
            End If
            i = i + 1
        Loop
        varReturn = x
        For j = i To 1 Step -1
            If varReturn >= 2 ^ (j - 1) Then
                varReturn = varReturn - 2 ^ (j - 1)
                strReturn = strReturn & "1"
            Else
                strReturn = strReturn & "0"
            End If
        Next
        If varMath = -1 Then
            strReturn = "-" & strReturn
        End If
        c10to2 = strReturn
    End Function
#End Region

End Class
