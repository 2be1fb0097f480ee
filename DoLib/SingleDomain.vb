''' <summary>
''' Holds one domain string and runs lookups on it through a shared domain helper, with the public
''' lookups reporting their results by raising MyEvent with a pipe-delimited line rather than by
''' returning values. NowDomain is set only by the constructors, so each instance serves one input.
''' PickDomain treats the input as a pipe list whose first field is the domain and echoes the
''' remaining fields after the registration text. TsoDomain and TroDomain read a pipe list of
''' update, creation and expiry dates from DoMainIsReg and reformat them, and TroDomain also uses
''' GetStatus to add a deletion date and a go/hold decision.
''' </summary>
Public Class SingleDomain
    Private NowDomain As String = ""
    Private Source As String = ""
    Dim myDoCmd As New domain
    Private ZgsjApi As String = "http://api.zgsj.com/agentserver/assist/?u_name=demo_agent&act=domaincheck&checkTime=20140719180905&checkSum=YOUR_CHECKSUM&d_name="
    ''' <summary>
    ''' Every result travels as one pipe-delimited line, so handlers must be attached before a
    ''' lookup is called.
    ''' </summary>
    Public Event MyEvent(ByVal nReturn As String)

    Public Sub New(str As String) '构造函数
        ' Carriage returns, line feeds and spaces are removed anywhere in the input, so "ab .com"
        ' plus a line break becomes "ab.com"; tabs are kept.
        NowDomain = Replace(Replace(Replace(str, vbCr, ""), vbLf, ""), " ", "")

    End Sub
    Public Sub New(str As String, s As String) '构造函数
        NowDomain = Replace(Replace(Replace(str, vbCr, ""), vbLf, ""), " ", "")
        Source = s
    End Sub
    Public Sub PickDomain()


        Dim c As String() = Split(NowDomain, "|")
        Dim Dname As String = c(0)
        ' Keeps everything after the first field, leading pipe included: for "ab.cn|x|y" (length
        ' 9) Dname is "ab.cn" (5), so NowN is the last 4 characters, "|x|y"; with no pipe NowN is
        ' empty.
        Dim NowN As String = Right(NowDomain, Len(NowDomain) - Len(Dname))
        Dim RetTxt As String
        Dim NowStatus As String = myDoCmd.DoMainIsReg(Dname)
        Dim RegStu = "已被注册"
        ' Only the exact reply "no" counts as 未被注册 (not registered); any other reply, an empty one
        ' included, is reported as 已被注册.
        If NowStatus = "no" Then
            RegStu = "未被注册"
        Else
            RegStu = "已被注册"
        End If
        ' "ab.cn|x|y" with reply "no" yields "ab.cn|未被注册|x|y"; there is no Try here, so a throwing
        ' lookup reaches the caller.
        RetTxt = Dname & "|" & RegStu & NowN
        RaiseEvent MyEvent(RetTxt)

    End Sub

    Public Sub TsoDomain()
        Try
            Dim DoRes As String
            DoRes = myDoCmd.DoMainIsReg(NowDomain)
            Dim NowStatus As String = "no"
            Dim NowExp As String = "未知"
            Dim NowUpdate As String = "未知"
            Dim NowCre As String = "未知"
            If DoRes = "no" Then
                NowStatus = "未被注册"
                Exit Sub
            Else
                NowStatus = "已被注册"
                Dim Arrt() As String = Split(DoRes, "|")
                ' A registered reply needs at least three pipe fields, read as update, creation,
                ' expiry; fewer fields leave all three dates as 未知 (unknown).
                If UBound(Arrt, 1) >= 2 Then

                    'chuangjianshijian
                    Dim rets As String = Arrt(1)
                    Dim DT1 As DateTime
                    ' The sentinel CRERR becomes 获取失败 (fetch failed) instead of a date; UPERR and
                    ' EXERR do the same for the other two fields.
                    If rets <> "CRERR" Then
                        ' The implicit String-to-DateTime conversion follows the current culture
                        ' and throws on text it cannot parse, which sends the whole call to the
                        ' Catch.
                        DT1 = rets
                        NowCre = Format(DT1, "yyyy年MM月dd日")
                    Else
                        NowCre = "获取失败"
                    End If

                    'gengxinshijian
                    Dim rets1 As String = Arrt(0)
                    Dim DT2 As DateTime
                    If rets1 <> "UPERR" Then
                        DT2 = rets1
                        NowUpdate = Format(DT2, "yyyy年MM月dd日")
                    Else
                        NowUpdate = "获取失败"
                    End If


                    Dim rets2 As String = Arrt(2)
                    Dim DT3 As DateTime
                    If rets2 <> "EXERR" Then
                        DT3 = rets2
                        NowExp = Format(DT3, "yyyy年MM月dd日")
                    Else
                        NowExp = "获取失败"
                    End If

                Else
                    NowCre = "未知"
                    NowUpdate = "未知"
                    NowExp = "未知"
                End If
            End If

            ' Five fields: domain, registration text, creation, update, expiry.
            Dim RetTxt As String = NowDomain & "|" & NowStatus & "|" & NowCre & "|" & NowUpdate & "|" & NowExp
            RaiseEvent MyEvent(RetTxt)


        Catch ex As Exception
            ' Any exception, from the lookup or a date conversion, yields the domain followed by
            ' four 失败 (failed) fields.
            Dim RetTxt As String = NowDomain & "|失败|失败|失败|失败"
            RaiseEvent MyEvent(RetTxt)
        End Try

    End Sub
    Public Sub TroDomain()
        Try
            Dim DoRes As String
            DoRes = myDoCmd.DoMainIsReg(NowDomain)
            ' Fetched before the dates and lowercased, so the final comparison ignores case; if
            ' this call throws, the Catch runs before any date work.
            Dim NowStu As String = LCase(myDoCmd.GetStatus(NowDomain))
            Dim NowStatus As String = "no"
            Dim NowExp As String = "未知"
            Dim NowUpdate As String = "未知"
            Dim NowCre As String = "未知"
            Dim NowDel As String = "未知"
            Dim NowSort As String = "立即执行"
            If DoRes = "no" Then
                NowStatus = "未被注册"
                NowExp = "未知"
            Else

                NowStatus = "已被注册"
                Dim Arrt() As String = Split(DoRes, "|")
                If UBound(Arrt, 1) >= 2 Then

                    'chuangjianshijian
                    Dim rets As String = Arrt(1)
                    Dim DT1 As DateTime
                    If rets <> "CRERR" Then
                        DT1 = rets
                        NowCre = Format(DT1, "yyyy年MM月dd日")
                    Else
                        NowCre = "获取失败"
                    End If

                    'gengxinshijian
                    Dim rets1 As String = Arrt(0)
                    Dim DT2 As DateTime
                    If rets1 <> "UPERR" Then
                        DT2 = rets1
                        NowUpdate = Format(DT2, "yyyy年MM月dd日")
                        ' The deletion estimate is the update date plus seven days with a fixed
                        ' 02:00 early-morning time; it stays 未知 when the update field is UPERR or
                        ' the fields are missing.
                        NowDel = Format(DateAdd(DateInterval.Day, 7, DT2), "yyyy年MM月dd日") & " 凌晨：02:00:00"
                    Else
                        NowUpdate = "获取失败"
                    End If


                    Dim rets2 As String = Arrt(2)
                    Dim DT3 As DateTime
                    If rets2 <> "EXERR" Then
                        DT3 = rets2
                        NowExp = Format(DT3, "yyyy年MM月dd日")
                    Else
                        NowExp = "获取失败"
                    End If

                Else
                    NowCre = "未知"
                    NowUpdate = "未知"
                    NowExp = "未知"
                End If
            End If
            ' The decision rests only on the status: pendingdelete or an empty status gives 立即执行
            ' (run now), anything else gives 暂不执行 (hold).
            If NowStu = "pendingdelete" Or NowStu = "" Then
                NowSort = "立即执行"
            Else

                NowSort = "暂不执行"
            End If
            ' Field order differs from TsoDomain: domain, creation, expiry, deletion, status,
            ' decision; the update date and registration text are not included.
            Dim RetTxt As String = NowDomain & "|" & NowCre & "|" & NowExp & "|" & NowDel & "|" & NowStu & "|" & NowSort
            RaiseEvent MyEvent(RetTxt)


        Catch ex As Exception
            ' The domain is followed by four 失败 fields and five dashes.
            Dim RetTxt As String = NowDomain & "|失败|失败|失败|失败|-|-|-|-|-"
            RaiseEvent MyEvent(RetTxt)
        End Try

    End Sub


    Public Sub GetStatus()
        Try
            Dim NowStu As String = LCase(myDoCmd.GetStatus(NowDomain))
            ' Sends "domain|status" in lowercase, or "domain|SearchErr" when the lookup throws.
            RaiseEvent MyEvent(NowDomain & "|" & NowStu)
        Catch ex As Exception
            RaiseEvent MyEvent(NowDomain & "|SearchErr")
        End Try
    End Sub
    Private Sub GetZgsj()
        Dim getc As New GetSource(ZgsjApi & NowDomain)
        AddHandler getc.MyEvents, AddressOf getc_Events
        Dim myThread1 As New Threading.Thread(AddressOf getc.GetAll)
    End Sub
    Private Sub getc_Events(ByVal re As String)
    End Sub
    Private Function GetSuff()
        Dim Str As String = Right(NowDomain, Len(NowDomain) - InStrRev(NowDomain, "."))
        Return Str
    End Function

End Class
