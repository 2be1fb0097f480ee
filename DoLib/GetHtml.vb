' Downloads a page synchronously and decodes its body with an encoding named by the caller,
' returning text instead of throwing on failure.
Imports System
Imports System.Text
Imports System.IO
Imports System.Net

Public Class GetHtml


    Public Sub New()
        '这类似于 Visual Basic 6.0 中的 Class_Initialize

    End Sub
    '获取页面html
    Public Function GetHTML(ByVal strPage As String, ByVal CodeType As String) As String
        ' "NULL" is only a starting value; every path returns either the page body or an error
        ' string.
        Dim strResult As String = "NULL"
        Dim httpResp As HttpWebResponse = Nothing
        Try
            Dim httpReq As HttpWebRequest = CType(System.Net.WebRequest.Create(strPage), System.Net.HttpWebRequest)
            httpResp = CType(httpReq.GetResponse(), System.Net.HttpWebResponse)

            Dim sr As StreamReader = New _
            System.IO.StreamReader(httpResp.GetResponseStream(), System.Text.Encoding.GetEncoding(CodeType))
            strResult = sr.ReadToEnd()
            httpReq.Abort()
            httpResp.Close()
            sr.Close()
            Return strResult
        Catch ex As Exception
            If Not httpResp Is Nothing Then httpResp.Close()
            ' A failed request or response, or an unknown CodeType name, comes back as text
            ' prefixed "ERROR! ", so callers must check that prefix rather than catch an
            ' exception.
            strResult = "ERROR! " + ex.Message
            Return strResult
        End Try
    End Function
End Class
