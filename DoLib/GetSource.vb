' Fetches a page or posts form data, then cuts out the text between a start marker and an end
' marker in HTML. Construct it with a URL, adding form data if postData will be used. GetAll and
' GetLabel are parameterless Subs that report through MyEvents, so they can serve as thread entry
' points, as GetDoOtr does with GetAll. GetLabel reads its markers from _StrTop and _StrBottom,
' which must be set first, while the other extractors take the markers and the text as arguments.
' Markers go into the regex unescaped, so any regex metacharacters in them act as pattern syntax.
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net
Public Class GetSource
    Private strPage As String = ""
    Private strData As String = ""
    Private StrTop As String = ""
    Private StrBottom As String = ""
    Public Event MyEvents(ByVal str As String)
    Public Sub New(ByVal _url As String)
        Me.strPage = _url
    End Sub
    Public Sub New(ByVal _url As String, ByVal _data As String)
        Me.strPage = _url
        Me.strData = _data
    End Sub
    Public Property _StrTop() As String
        Get
            Return StrTop
        End Get
        Set(ByVal Value As String)
            StrTop = Value
        End Set
    End Property
    Public Property _StrBottom() As String
        Get
            Return StrBottom
        End Get
        Set(ByVal Value As String)
            StrBottom = Value
        End Set
    End Property
    ''' <summary>
    ''' Decodes with StreamReader's default (UTF-8 unless a byte order mark says otherwise). Any
    ''' exception becomes an "ERROR! " string, which GetLabel and GetAll then handle as if it were
    ''' the page.
    ''' </summary>
    Public Function GetHTML() As String
        Dim strResult As String = "NULL"
        Try
            Dim httpReq As HttpWebRequest = CType(System.Net.WebRequest.Create(Me.strPage), System.Net.HttpWebRequest)
            Dim httpResp As HttpWebResponse = CType(httpReq.GetResponse(), System.Net.HttpWebResponse)
            Dim sr As StreamReader = New _
            System.IO.StreamReader(httpResp.GetResponseStream())
            strResult = sr.ReadToEnd()
            sr.Close()
            Return strResult
        Catch ex As Exception
            strResult = "ERROR! " + ex.Message
            Return strResult
        End Try
    End Function

    ''' <summary>
    ''' Sends strData as an ASCII urlencoded POST body, so non-ASCII characters become "?", and
    ''' decodes the reply as GB2312. Unlike GetHTML it has no Try, so network errors reach the
    ''' caller.
    ''' </summary>
    Public Function postData() '--------------抓取发送post内容
        Dim strUrl As New Uri(strPage)
        Dim request As HttpWebRequest = CType(System.Net.WebRequest.Create(strUrl), System.Net.HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        ' Encode the parameters as form data:
        Dim requestData() As Byte = Encoding.ASCII.GetBytes(strData)
        ' ContentLength has to be set before GetRequestStream opens the stream.
        request.ContentLength = requestData.Length
        ' Write the request data to the request stream:
        Dim requestStream As Stream = request.GetRequestStream()
        requestStream.Write(requestData, 0, requestData.Length)
        requestStream.Close()
        Dim respone As HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
        Dim sr As StreamReader = New _
            System.IO.StreamReader(respone.GetResponseStream(), System.Text.Encoding.GetEncoding("GB2312"))
        Dim re As String = sr.ReadToEnd()
        sr.Close()
        Return re
    End Function

    Public Sub GetLabel()
        Dim strHtml As String = GetHTML() '取得网页
        Dim reg, strResult As String
        Dim mc As MatchCollection
        ' The lazy (.|\n)*? ends each match at the nearest StrBottom, so "<b>x</b><b>y</b>" with
        ' markers "<b>" and "</b>" gives two matches, "x" and "y".
        reg = "" & StrTop & "((.|\n)*?)" & StrBottom & ""
        strResult = ""
        Dim rg As New Regex(reg)
        mc = rg.Matches(strHtml)
        For i As Integer = 0 To mc.Count - 1
            strResult = mc(i).Value
            ' Replace removes every occurrence, so a StrTop string inside the captured text is
            ' deleted as well.
            strResult = Replace(strResult, StrTop, "")
            strResult = Replace(strResult, StrBottom, "")
            RaiseEvent MyEvents(strResult)
            ' The wait also follows the last match, so n matches hold the calling thread for about
            ' 20·n seconds.
            System.Threading.Thread.Sleep(20000)
        Next
        rg = Nothing
    End Sub
    Public Sub GetAll()
        ' Raises MyEvents exactly once, with either the page text or the "ERROR! " text.
        Dim strHtml As String = GetHTML() '取得网页
        RaiseEvent MyEvents(strHtml)
    End Sub


    '取得Html的totil
    Public Function GetLabel(ByVal str As String, ByVal str_top As String, ByVal str_bottom As String)
        Dim reg, strResult As String
        Dim mc As MatchCollection
        ' Each match is appended with a leading comma, so matches "a" and "b" give ",a,b" and no
        ' match gives "". The markers are stripped afterwards from the joined string.
        reg = "" & str_top & "((.|\n)*?)" & str_bottom & ""
        strResult = ""
        Dim rg As New Regex(reg)
        mc = rg.Matches(str)
        For i As Integer = 0 To mc.Count - 1
            strResult = strResult & "," & mc(i).Value
        Next
        strResult = Replace(strResult, str_top, "")
        strResult = Replace(strResult, str_bottom, "")
        GetLabel = strResult
        rg = Nothing
    End Function
    '取得日期
    Public Function GetDate(ByVal str As String, ByVal str_top As String, ByVal str_bottom As String)
        Dim reg, strResult As String
        Dim mc As MatchCollection
        reg = "" & str_top & "((.|\n)*?)" & str_bottom & ""
        strResult = ""
        Dim rg As New Regex(reg)
        mc = rg.Matches(str)
        ' Each pass overwrites strResult, so only the last match is kept: "<i>1</i><i>2</i>" gives
        ' "2", and no match leaves "".
        For i As Integer = 0 To mc.Count - 1
            strResult = mc(i).Value
        Next
        strResult = Replace(strResult, str_top, "")
        strResult = Replace(strResult, str_bottom, "")
        GetDate = strResult
        rg = Nothing
    End Function
    '获取td数据内容-----需要分隔符,
    Public Function GetTinHtml(ByVal str As String, ByVal str_top As String, ByVal str_bottom As String)
        Dim reg, strResult As String
        Dim mc As MatchCollection
        reg = "" & str_top & "((.|\n)*?)" & str_bottom & ""
        strResult = ""
        Dim rg As New Regex(reg)
        mc = rg.Matches(str)
        ' Like GetDate, only the last match survives the loop, and no separator is added.
        For i As Integer = 0 To mc.Count - 1
            strResult = mc(i).Value
        Next
        strResult = Replace(strResult, str_top, "")
        strResult = Replace(strResult, str_bottom, "")
        GetTinHtml = strResult
        rg = Nothing
    End Function

    Public Function GetTin(ByVal str As String, ByVal str_top As String, ByVal str_bottom As String)
        Try
            Dim reg, strResult As String
            Dim mc As MatchCollection
            reg = "" & str_top & "((.|\n)*?)" & str_bottom & ""
            strResult = ""
            Dim rg As New Regex(reg)
            mc = rg.Matches(str)
            ' Joins the matches with leading commas like the GetLabel overload, then deletes every
            ' ASCII space, so " a b " between the markers becomes ",ab".
            For i As Integer = 0 To mc.Count - 1
                strResult = strResult & "," & mc(i).Value
            Next
            strResult = Replace(strResult, str_top, "")
            strResult = Replace(strResult, str_bottom, "")
            strResult = Replace(strResult, " ", "")
            GetTin = strResult
            rg = Nothing
        Catch ex As Exception
            ex = Nothing
            GetTin = ""
        End Try

    End Function
End Class
