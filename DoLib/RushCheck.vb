Imports System.Collections.ArrayList
Imports System.Threading
Public Class RushCheck
    ''' <summary>
    ''' Names here are rechecked round after round; it must be set through the ArrayList constructor
    ''' before Run.
    ''' </summary>
    Private DoList As ArrayList
    Private IsRun As Boolean = True
    Public Property _IsRun() As Boolean
        Get
            Return IsRun
        End Get
        Set(ByVal value As Boolean)
            IsRun = value
        End Set
    End Property
    Public Sub New()
    End Sub
    Public Sub New(ByVal Dl As ArrayList)
        DoList = Dl
    End Sub

    ''' <summary>
    ''' Queues a fresh DomainQ check for every listed name, 50 ms apart, until the list is empty or
    ''' IsRun is False. Results arrive later, so a name can be queued again before its result
    ''' removes it.
    ''' </summary>
    Public Sub Run()
        While DoList.Count >= 1
            ' Each round goes through a copy, since Doth_ReDoinfo removes names from pool threads.
            Dim Names As Object()
            SyncLock DoList.SyncRoot
                Names = DoList.ToArray()
            End SyncLock
            For c As Integer = 0 To UBound(Names)
                Try
                    Threading.Thread.Sleep(50)
                    Dim Do1 As New DomainQ(Names(c).ToString)
                    AddHandler Do1.ReDoinfo, AddressOf Doth_ReDoinfo
                    ThreadPool.QueueUserWorkItem(AddressOf Do1.DoMainIsReg)
                    ' Tested after queuing, so the current name is still checked once more.
                    If IsRun = False Then Return
                Catch ex As Exception

                End Try
            Next
        End While
    End Sub

    Private Sub Doth_ReDoinfo(ByVal D As DoInfo)
        ' Names with this status stay in DoList and keep being checked. RunRush is raised only
        ' when Status is "no"; otherwise only a queue message is sent.
        If D.DoStaStr = "可以抢注" Then
            If D.Status = "no" Then
                RaiseEvent RunRush(D.Dname)
                RaiseEvent MyReturn(D.Dname & " 正在发送抢注请求。")
            Else
                RaiseEvent MyReturn(D.Dname & " 正在进行域名抢注排队。")
            End If
        Else
            ' Any other status also raises RunRush, then removes the name so Run stops rechecking
            ' it. ArrayList.Remove drops only the first equal entry.
            RaiseEvent RunRush(D.Dname)
            SyncLock DoList.SyncRoot
                DoList.Remove(D.Dname)
            End SyncLock
            RaiseEvent MyReturn(D.Dname & " 无法抢注，已退出查询列表")

        End If
    End Sub
   
    Public Event RunRush(ByVal D As String)
    Public Event MyReturn(ByVal str As String)
End Class
