''' <summary>
''' Holds what DownLoad.GetInfo learns about a remote file: extension, name, size and an extra
''' server text such as a welcome message, set through the properties or the four-argument
''' constructor.
''' </summary>
Public Class FileIn
    Private Ftype As String '文件类型
    Private Fname As String ' 文件名称
    Private Fother As String ' 其它信息 如欢迎信息
    ''' <summary>
    ''' Size in bytes as reported by the server. It is 0 when GetInfo fails or the scheme is
    ''' unsupported, and an HTTP length of -1 is stored unchanged.
    ''' </summary>
    Private Fsize As Double ' 文件大小
    Public Property FileType() As String
        Get
            Return Ftype
        End Get
        Set(ByVal value As String)
            Ftype = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return Fname
        End Get
        Set(ByVal value As String)
            Fname = value
        End Set
    End Property
    Public Property FileSize() As Double
        Get
            Return Fsize
        End Get
        Set(ByVal value As Double)
            Fsize = value
        End Set
    End Property
    Public Property FileOther() As String
        Get
            Return Fother
        End Get
        Set(ByVal value As String)
            Fother = value
        End Set
    End Property
    '实现初始化
    Public Sub New()

    End Sub
    Public Sub New(ByVal [type] As String, ByVal name As String, ByVal size As Double, ByVal other As String)
        Ftype = [type]
        Fname = name
        Fsize = size
        Fother = other
    End Sub
End Class
