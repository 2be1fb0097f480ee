Imports System.Threading
Imports System.Security.Cryptography


Public Class MyReplace
    Private Input As String = ""

    Public Sub New(ByVal i As String)
        Input = i
    End Sub

    Public Sub ReplaceC_Str()
        Dim str As String = Input
        Try
            ' Tokens are separated by spaces. A token passes when it is a 2 to 62 char label of
            ' letters, digits and inner hyphens followed by one or more listed suffixes, so
            ' "abc.com.cn" passes and "a.com" does not.
            Dim strs As Array = Split(str, " ")
            Dim li As New List(Of String)
            Dim sta As String = ""
            For Each s As String In strs
                Dim Check As ViliDate
                Check = New ViliDate
                Check._Input = LCase(s)
                Check._Reg = "^([a-z0-9][a-z0-9\-]{0,60}[a-z0-9])(\.com|\.net|\.org|\.cc|\.cn|\.tv)+$"

                If Check.vilidate = True Then
                    ' The original token is kept, not the lowercased copy, and Distinct is
                    ' case-sensitive, so "ABC.com" and "abc.com" are both raised.
                    li.Add(s)
                End If
            Next
            Dim dd As String
            For Each dd In li.Distinct
                Threading.Thread.Sleep(100)
                RaiseEvent ReturnStr(dd)
            Next
        Catch ex As Exception

        End Try
        ' Raised outside the Try, so listeners get "#RunOver#" even after an exception.
        RaiseEvent ReturnStr("#RunOver#")
    End Sub


    Public Sub ReplaceC_List()
        Dim str As String = Input
        Dim li As New List(Of String)
        Try
            Dim strs As Array = Split(str, " ")
            Dim sli As New List(Of String)
            For Each s As String In strs
                Dim Check As ViliDate
                ' Unlike ReplaceC_Str, the token is passed without LCase.
                Check = New ViliDate(s, "^([a-z0-9][a-z0-9\-]{0,60}[a-z0-9])(\.com|\.net|\.org|\.cc|\.cn|\.tv)+$")
                If Check.vilidate() = True Then
                    sli.Add(s)
                End If
            Next
            str = ""
            For Each d As String In sli.Distinct
                li.Add(d)
            Next
        Catch ex As Exception

        End Try
        ' li is filled only after every token has been checked, so an exception while checking
        ' raises an empty list.
        RaiseEvent ReturnList(li)
    End Sub

    Private Function ReplaceC(ByVal str As String) As String
        Try
            Dim strs As Array = Split(str, "|")
            Dim li As New List(Of String)
            For Each s As String In strs
                li.Add(s)
            Next
            str = ""
            For Each d As String In li.Distinct
                ' Each distinct part gets a leading "|", so "a|b|a" becomes "|a|b".
                str &= "|" & d
            Next
        Catch ex As Exception

        End Try
        Return str
    End Function

    Public Event ReturnStr(ByVal re As String)
    Public Event ReturnList(ByVal re As List(Of String))

End Class
