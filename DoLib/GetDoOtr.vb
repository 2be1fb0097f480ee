''' <summary>
''' Fetches the page at the stored URL on a new thread through DoLib.GetSource.GetAll and re-raises
''' its text as ReturnStr, so ReturnStr handlers run on that worker thread.
''' </summary>
Public Class GetDoOtr
    Dim _Url As String = ""
    Public Event ReturnStr(ByVal re As String)
    Public Sub New(ByVal url As String)
        Me._Url = url
    End Sub
    Public Sub getHtml()
        Dim newGet As New DoLib.GetSource(Me._Url)
        AddHandler newGet.MyEvents, AddressOf newGet_MyEvents
        Dim newThr As New System.Threading.Thread(AddressOf newGet.GetAll)
        newThr.Start()
    End Sub
    Private Sub newGet_MyEvents(ByVal re As String)
        RaiseEvent ReturnStr(re)
    End Sub
End Class
