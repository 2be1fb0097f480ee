''' <summary>
''' Blocks the calling thread for St milliseconds, 10 by default, then raises RunOver with that
''' count.
''' </summary>
Public Class Sleep
    Private St As Integer = 10

    Public Event RunOver(ByVal t As Integer)

    Public Sub New(ByVal t As Integer) '构造函数
        St = t
    End Sub
    Public Sub Run()
        '线程的启动和休眠，下面是一个典型的例子
        System.Threading.Thread.Sleep(St)
        RaiseEvent RunOver(St)
    End Sub
End Class
