' Downloads one URL into a folder with WebClient's asynchronous file download and reports through
' the DownPro event. DownStar first compares the remote size from GetInfo with the size of any
' local file at the target path, and downloads only when the remote file is larger. During the
' transfer the WebClient handlers forward progress as stage Downing. The end is reported as stage
' Downed, with 1 in the numeric arguments after a finished transfer and 2 when the download was
' skipped.
Imports System.IO
Imports System.Net
Public Class DownLoad
    Private WithEvents myWebclient As New WebClient
    Public Event DownPro(ByVal file As String, ByVal stag As String, ByVal Fsize As Double, ByVal Receive As Double, ByVal PValue As Integer) '来表示
    Dim WebUrl As String = ""
    Dim FilePath As String = ""
    Dim FileName As String = ""
    Dim DiskPath As String = ""
    Private StopRun As Boolean = False
    '停止下载属性
    Public Property _Stop() As Boolean
        Get
            Return StopRun
        End Get
        Set(ByVal value As Boolean)
            StopRun = value

        End Set
    End Property
    '新建实例 只需要 urls 
    Public Sub New(ByVal url As String, ByVal Path As String, ByVal Fname As String)
        WebUrl = url
        FilePath = Path
        FileName = Fname
        ' Folder and name are joined with one backslash; this is recomputed below when no name is
        ' given.
        DiskPath = FilePath & "\" & FileName
        '取文件名
        If FileName = "" Then
            ' Takes the text after the last slash: for a/b/c.zip, InStrRev gives 4 and Right keeps
            ' 9 - 4 = 5 characters, c.zip.
            FileName = Right(WebUrl, Len(WebUrl) - InStrRev(WebUrl, "/"))
            DiskPath = FilePath & "\" & FileName
        End If
    End Sub
    Public Sub DownStar() '开始下载
        '注意异步下载文件 不能验证文件是否存在
        If AllowDown() Then
            ' Returns at once; progress and completion arrive on the two WebClient handlers below.
            myWebclient.DownloadFileAsync(New Uri(WebUrl), DiskPath)
        Else
            RaiseEvent DownPro(FileName, "Downed", 2, 2, 2)
        End If
    End Sub
    '验证是否可以下载
    '可以下载的话返回true  否则返回false
    Private Function AllowDown() As Boolean
        ' A missing local file counts as size 0, so any positive remote size allows the download.
        Dim temp As Double = GetFileSize(DiskPath)
        Dim myFile As FileIn = GetInfo(WebUrl)
        ' GetInfo reports 0 for unsupported schemes and failed requests, so those never download
        ' and show the message. An HTTP length of -1, sent when the size is unknown, also blocks
        ' the download, but without the message.
        If myFile.FileSize <= temp Then
            If myFile.FileSize = 0 Then
                MsgBox("数据不存在")
            End If
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub myWebclient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles myWebclient.DownloadProgressChanged
        Dim Tsize As Double = e.TotalBytesToReceive
        Dim Rsize As Double = e.BytesReceived
        Dim Pv As Integer = e.ProgressPercentage
        RaiseEvent DownPro(FileName, "Downing", Tsize, Rsize, Pv)

    End Sub
    Private Sub myWebclient_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles myWebclient.DownloadFileCompleted
        RaiseEvent DownPro(FileName, "Downed", 1, 1, 1)
    End Sub
    Private Function GetFolderSize(ByVal DirPath As String, Optional ByVal IncludeSubFolders As Boolean = True) As Long
        Dim Size As Long
        Dim fileInfo As System.IO.FileInfo
        Dim DirInfo As System.IO.DirectoryInfo
        Dim ex As Exception
        Dim dir As New System.IO.DirectoryInfo(DirPath)

        Try
            '遍历文件夹下得所有文件取得它们得lenght属性，肯定这是必须的
            For Each fileInfo In dir.GetFiles
                Size = Size + fileInfo.Length
            Next
            If IncludeSubFolders = True Then
                '这边采用了递归来取得子文件夹的信息
                For Each DirInfo In dir.GetDirectories
                    Size += GetFolderSize(DirInfo.FullName, True)
                Next
            End If
        Catch ex
            ex.ToString()
        End Try
        Return Size
    End Function
    '获得已下载的文件大小
    Function GetFileSize(ByVal sFileName As String) As Long
        Dim lSize As Double = 0
        ' Any failure to read the length, such as a missing file, yields 0.
        Try
            Dim FFileInfo As New FileInfo(sFileName)
            lSize = FFileInfo.Length
        Catch ex As Exception
            lSize = 0
            ex = Nothing
        End Try
        Return lSize
    End Function

    Private Function GetInfo(ByVal URL As String) As FileIn
        Dim temp As New FileIn
        Try
            ' InStrRev is 1-based and Substring 0-based, so the start lands just after the dot:
            ' for a/b/c.zip the dot is at 6, and Substring(6, 3) gives zip.
            temp.FileType = URL.Substring(InStrRev(URL, "."), Len(URL) - InStrRev(URL, ".")) '获取扩展名
            temp.FileName = URL.Substring(InStrRev(URL, "/"), Len(URL) - InStrRev(URL, "/")) '获取文件名
            If URL.ToLower.StartsWith("http://") Then
                Dim req As Net.HttpWebRequest = Net.WebRequest.Create(URL)
                req.MaximumAutomaticRedirections = 4
                req.MaximumResponseHeadersLength = 4
                req.Credentials = CredentialCache.DefaultCredentials
                ' The response is closed right after its headers are read; only ContentLength and
                ' the Server header are kept.
                Dim response As Net.HttpWebResponse = req.GetResponse()
                temp.FileSize = response.ContentLength '获取文件大小
                temp.FileOther = response.Server '新增服务器信息
                response.Close()
                Return temp

            ElseIf URL.ToLower.StartsWith("ftp://") Then
                Dim req As FtpWebRequest = WebRequest.Create(URL)
                req.Method = WebRequestMethods.Ftp.GetFileSize '采用获取文件大小模式
                req.UseBinary = True '采用二进制传输
                Dim ftpsize As FtpWebResponse = Nothing
                ftpsize = CType(req.GetResponse, FtpWebResponse)
                Dim lfile As Stream = ftpsize.GetResponseStream
                temp.FileSize = ftpsize.ContentLength '获取文件大小
                lfile.Close()
                ftpsize.Close()
                temp.FileOther = ftpsize.WelcomeMessage '获取欢迎信息
                Return temp
            Else
                temp.FileName = "fenmetra"
                temp.FileType = "fenmetra"
                temp.FileSize = 0
                temp.FileOther = "fenmetra"
                Return temp
            End If

        Catch ex As Exception
            ' Any exception, such as a failed request, gives size 0 and placeholder texts.
            temp.FileName = "404"
            temp.FileType = "404"
            temp.FileSize = 0
            temp.FileOther = "404"
            Return temp
        End Try
    End Function

End Class
