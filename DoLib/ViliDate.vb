' Tests whether an input string matches a regular expression, both held in properties or passed to
' the two-argument constructor.
Imports System.Text.RegularExpressions

Public Class ViliDate
    Private InputStr As String = ""
    Public Property _Input() As String
        Get
            Return InputStr
        End Get
        Set(ByVal value As String)
            InputStr = value
        End Set
    End Property
    Private RegStr As String = ""
    Public Property _Reg() As String
        Get
            Return RegStr
        End Get
        Set(ByVal value As String)
            RegStr = value
        End Set
    End Property
    Public Sub New()

    End Sub
    Public Sub New(ByVal i As String, ByVal r As String)
        InputStr = i
        RegStr = r
    End Sub
    Public Function vilidate() As Boolean
        Dim re As Boolean
        ' The pattern is compiled on every call, and an invalid pattern throws here. IsMatch
        ' succeeds on a match anywhere unless the pattern is anchored, so "\d" matches "ab1".
        Dim n As Regex = New Regex(RegStr)

        re = n.IsMatch(InputStr)
        If re = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
