Imports System.Threading
Imports System.Security.Cryptography
Imports System.Windows.Forms


Public Class RuleDoth
    Private InputStr As String = ""
    Private myDoCmd As New domain
    ''' <summary>
    ''' Multiplied by the alternative count of each group, giving the number of combinations AllRun
    ''' walks: "a,b|x,y,z" gives 2 × 3 = 6.
    ''' </summary>
    Private AllDoNums As Double = 1
    Sub New()
    End Sub

    ''' <summary>
    ''' AppIsRun starts False, so _AppIsRun must be set True before AllRun or the loop ends at once.
    ''' rulePause starts True, so the loop only sleeps until _RulePause is set False.
    ''' </summary>
    Private AppIsRun As Boolean = False
    Private rulePause As Boolean = True
    Public Property _AppIsRun() As Boolean
        Get
            Return AppIsRun
        End Get
        Set(ByVal value As Boolean)
            AppIsRun = value
        End Set
    End Property
    Public Property _RulePause() As Boolean
        Get
            Return rulePause
        End Get
        Set(ByVal value As Boolean)
            rulePause = value
        End Set
    End Property
    Sub New(ByVal str As String)
        InputStr = ReplaceK(str)
    End Sub

    Public Sub AllRun()
        Dim str As String = ""
        Dim a1(70, 1500) As String
        Dim p(70) As Integer
        Dim d As Array
        Dim cc As Integer = 0

        Dim s As String = myDoCmd.ChgStr(InputStr)


        If myDoCmd.vilidate(s) = True Then
            ' Groups split on "|" and alternatives on ","; a1(c, n) holds alternative n of group
            ' c, and "" marks the end of a group, so a group can hold at most 1501 alternatives.
            Dim SArr As Array = Split(s, "|")
            cc = UBound(SArr)
            ReDim a1(cc, 1500)
            For c As Integer = 0 To cc
                For c1 As Integer = 0 To 1500
                    a1(c, c1) = ""
                Next
            Next
            ReDim p(cc)
            For c As Integer = 0 To cc
                Application.DoEvents()
                p(c) = 0
                d = Split(SArr(c), ",")
                AllDoNums = AllDoNums * (UBound(d) + 1)
                For c1 As Integer = 0 To UBound(d)
                    a1(c, c1) = d(c1)
                Next
            Next

            ' p works like an odometer with one digit per group. For "a,b|x,y" the loop builds
            ' "ax" and "ay"; then group 1 runs past its end, p(1) resets, p(0) becomes 1 and no
            ' name is built. Next come "bx" and "by", and the loop stops once a1(0, 2) is "".
            While a1(0, p(0)) <> ""
                If AppIsRun = False Then
                    Exit While
                End If
                If rulePause = True Then
                    Threading.Thread.Sleep(1000)
                Else

                    str = ""
                    For c As Integer = 0 To cc
                        Application.DoEvents()
                        If a1(c, p(c)) <> "" Then
                            str &= a1(c, p(c))
                        Else
                            str = ""
                            If c < 1 Then
                                Exit While
                            Else
                                For c1 As Integer = c To cc
                                    p(c1) = 0
                                Next
                                ' The -1 cancels the p(cc) + 1 below, so the last group restarts
                                ' at 0.
                                p(cc) = -1
                                p(c - 1) = p(c - 1) + 1
                                Exit For
                            End If
                        End If
                    Next
                    p(cc) = p(cc) + 1
                    If str <> "" Then
                        Dim d1 As DomainQ = New DomainQ(str)
                        AddHandler d1.ReDoinfo, AddressOf Doth_ReDoinfo
                        ' Each name is checked on the thread pool, and results come back through
                        ' Doth_ReDoinfo on pool threads rather than the caller's thread.
                        ThreadPool.QueueUserWorkItem(AddressOf d1.DoMainIsReg)
                    End If
                    Threading.Thread.Sleep(100)
                End If
            End While
            AppIsRun = False
            ' Only reached when the ChgStr result passes vilidate; otherwise AllRun returns
            ' without raising any event.
            RaiseEvent MyEvent("#RunOver#", "")
        End If
    End Sub

    Private Sub Doth_ReDoinfo(ByVal re As DoInfo)
        RaiseEvent ReturnDo(re)
    End Sub

    Public Event MyEvent(ByVal ReType As String, ByVal nReturn As String)     '定义进度事件
    Public Event ReturnDo(ByVal Dinfo As DoInfo)     '定义进度事件

End Class
