''' <summary>
''' What a lookup learns about one domain name. The lookups fill the fields; Suffix, length and
''' Type are read off the name itself.
''' </summary>
Public Class DoInfo
    Public Dname As String = ""
    Public IsReg As String = ""
    Public RegTime As String = ""
    Public UpTime As String = ""
    Public OverTime As String = ""
    Public Status As String = ""
    Public DoStaStr As String = ""
    Public Email As String = ""
    Public Beian As String = ""

    Public Sub New(ByVal D As String)
        Dname = D
    End Sub
    ''' <summary>
    ''' The lowercase text after the first dot: "abc.com" gives "com", "abc.com.cn" gives "com.cn".
    ''' </summary>
    Public ReadOnly Property Suffix() As String
        Get
            Return LCase(Mid(Dname, InStr(Dname, ".") + 1))
        End Get
    End Property
    ''' <summary>
    ''' The length of the name before its suffix: "abcde.com" gives 5.
    ''' </summary>
    Public ReadOnly Property length() As Integer
        Get
            If InStr(Dname, ".") = 0 Then Return Len(Dname)
            Return InStr(Dname, ".") - 1
        End Get
    End Property
    ''' <summary>
    ''' The kind of the name before its suffix: 1 digits only, 2 letters only, 3 anything else
    ''' (letters with digits or hyphens). 0 is never given; Text uses it to mean any kind.
    ''' </summary>
    Public ReadOnly Property Type() As Integer
        Get
            Dim n As String = LCase(Left(Dname, length))
            If System.Text.RegularExpressions.Regex.IsMatch(n, "^[0-9]+$") Then Return 1
            If System.Text.RegularExpressions.Regex.IsMatch(n, "^[a-z]+$") Then Return 2
            Return 3
        End Get
    End Property
End Class
