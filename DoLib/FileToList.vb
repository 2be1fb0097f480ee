''' <summary>
''' Reads the text produced by a DoLib.MyDes built from the stored file name and raises MyReturn
''' once for each usable line. GetList runs MyDes.ReadStr on a new thread. When its ReturnStr
''' arrives, GetList splits the text into CRLF lines and raises MyReturn with the first two "≡"
''' fields of each line, so handlers run on that worker thread. GetLab reads synchronously through
''' ReadStrFn. It raises MyReturn for lines that start with Lab (default "Nopara") and are longer
''' than Lab, passing the text after Lab and one more character: "Nopara=abc" gives "abc".
''' </summary>
Public Class FileToList
    Dim FileName As String = ""
    Dim Lab As String = "Nopara"
    Public Event MyReturn(ByVal lab As String, ByVal re As String)
    Public Sub New(ByVal f As String)
        Me.FileName = f
    End Sub
    Public Sub New(ByVal f As String, ByVal l As String)
        Me.FileName = f
        Me.Lab = l
    End Sub
    Public Sub GetList()
        Dim newDec As New DoLib.MyDes("", Me.FileName)
        AddHandler newDec.ReturnStr, AddressOf TheDec_ReturnStr
        Dim newThr As New Threading.Thread(AddressOf newDec.ReadStr)
        newThr.Start()
    End Sub

    Private Sub TheDec_ReturnStr(ByVal re As String)
        Dim str As Array
        str = Split(re, vbCrLf)
        For i As Integer = 0 To UBound(str)
            Dim h As String = str(i)
            Dim h2 As Array = Split(h, "≡")
            If UBound(h2) >= 1 Then
                RaiseEvent MyReturn(h2(0), h2(1))

            End If
        Next
    End Sub

    Public Sub GetLab()
        Dim newDes As New DoLib.MyDes("", Me.FileName)
        Dim re As String = newDes.ReadStrFn.ToString
        Dim str As Array
        str = Split(re, vbCrLf)
        For i As Integer = 0 To UBound(str)
            Dim TextLine As String = str(i)
            If Left(TextLine, Len(Lab)) = Lab And Len(TextLine) > Len(Lab) Then
                RaiseEvent MyReturn(Lab, Right(TextLine, Len(TextLine) - Len(Lab) - 1))
            End If
        Next
    End Sub

End Class
