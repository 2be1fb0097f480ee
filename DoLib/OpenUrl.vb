''' <summary>
''' Opens the stored URL or path through Process.Start with its associated program.
''' </summary>
Public Class OpenUrl
    Private Url As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal _url As String)
        Url = _url
    End Sub

    Public Sub p()
        Diagnostics.Process.Start(Url)
    End Sub

End Class
