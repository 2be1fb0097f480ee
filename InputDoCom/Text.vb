' Reads text files and folder listings and hands results back through events rather than return
' values. Text works on the path given to its constructor. GetStr, GetStrV and GetFiles each raise
' MyEvent once with "GetStr", while GetStrL raises one "GetStr" per line and then "RunOver".
' SaveText takes a name and content and writes them through PublicFn.writetext in mode 1 or 2,
' creating the file first when absent. Handlers must be attached before calling, because
' RaiseEvent runs them synchronously.
Imports System.IO

Public Class Text
    Private FileName As String
    Public Event MyEvent(ByVal ReType As String, ByVal nReturn As String)

    ''' <summary>
    ''' This leaves FileName as Nothing, so the read methods fall into their catch paths. GetStr
    ''' then reports an empty string, and GetStrL raises "RunOver" with "RunOver".
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal Files As String)
        Me.FileName = Files
    End Sub
    Public Sub GetStr()
        Dim str As String = GetTxt(FileName)
        RaiseEvent MyEvent("GetStr", str)
    End Sub
    Public Sub GetFile()
        Dim dgf As New OpenFileDialog
        dgf.InitialDirectory = Application.StartupPath
        dgf.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 preselects All files rather than txt files.
        dgf.FilterIndex = 2
        dgf.RestoreDirectory = True
        If dgf.ShowDialog() = Windows.Forms.DialogResult.OK Then
            MsgBox(dgf.FileName)
        End If
    End Sub
    Public Sub GetStrV()
        Dim str As String = GetTxtV(FileName)
        RaiseEvent MyEvent("GetStr", str)
    End Sub
    Public Sub GetStrL()
        Try
            Dim sr As StreamReader
            sr = New StreamReader(Me.FileName)
            Using sr
            Dim line As String
            line = ""
            Do
                line = sr.ReadLine()
                If Not line Is Nothing Then
                    RaiseEvent MyEvent("GetStr", line)
                End If
            Loop Until line Is Nothing
            End Using
            ' An empty payload marks a normal end. The catch below sends "RunOver" instead,
            ' possibly after some lines were already raised.
            RaiseEvent MyEvent("RunOver", "")
        Catch ex As Exception
            RaiseEvent MyEvent("RunOver", "RunOver")
        End Try
    End Sub
    Public Function GetTxt(ByVal FilePath As String)
        Try
            Application.DoEvents()
            GetTxt = File.ReadAllText(FilePath)
            ' VB Trim removes only spaces, so " a\r\nb " becomes "a\nb", while a trailing line
            ' feed would stay.
            GetTxt = Trim(Replace(GetTxt, vbCr, ""))
        Catch ex As Exception
            GetTxt = ""
            ex = Nothing
        End Try
    End Function
    Public Function GetTxtV(ByVal FilePath As String)
        Try
            Application.DoEvents()
            ' Unlike GetTxt, the content is returned with carriage returns and edge spaces
            ' untouched.
            GetTxtV = File.ReadAllText(FilePath)
        Catch ex As Exception
            GetTxtV = ""
            ex = Nothing
        End Try
    End Function
    Public Sub GetFiles()
        Dim str As String
        str = GetAllFile(Me.FileName)
        RaiseEvent MyEvent("GetStr", str)
    End Sub
    Public Function GetAllFile(ByVal path As String)
        Try
            Dim str As String = ""
            Dim dir As New DirectoryInfo(path)
            Dim listTemp As New List(Of FileInfo)() '将获得的目录信息放入到list中 
            For Each fileInf As FileInfo In dir.GetFiles() 'dir.GetFiles是获取目录中所有文件
                listTemp.Add(fileInf)
            Next
            Dim query1 = From file In listTemp
                         Order By file.LastWriteTime Descending
                         Select file '将获得的list通过linq做处理，按修改时间由新到旧排序
            Dim list As List(Of FileInfo) = query1.ToList()
            For Each fileInfo As FileInfo In list '对排序后的list再进行遍历，赋值
                '输出信息 
                str = str & "|" & Replace(Replace(fileInfo.Name, ".csv", ""), ".txt", "") & "," & fileInfo.CreationTime
            Next
            Return str
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
Public Class SaveText
    Private FileName As String
    Private FileStr As String
    Public Event MyEvents(ByVal re As String)
    Public Sub New(ByVal Name As String, ByVal str As String)
        Me.FileName = Name
        Me.FileStr = str
    End Sub
    Public Sub SaveRun()
        SaveStr(Me.FileStr, Application.StartupPath & "\" & Me.FileName & ".txt")
    End Sub
    Public Sub SaveNew()
        RemDolist(Application.StartupPath & "\" & Me.FileName & ".txt", Me.FileStr)
        RaiseEvent MyEvents("SaveOk")
    End Sub
    ''' <summary>
    ''' SaveNew appends ".txt" to the startup-folder path, SaveApp uses the name unchanged in that
    ''' folder, and SaveAllPath treats the name as a full path.
    ''' </summary>
    Public Sub SaveApp()
        AppDolist(Application.StartupPath & "\" & Me.FileName, Me.FileStr)
        RaiseEvent MyEvents("SaveOk")
    End Sub
    Public Sub SaveAllPath()
        AppDolist(Me.FileName, Me.FileStr)
        RaiseEvent MyEvents("SaveOk")
    End Sub
    Private Sub SaveStr(ByVal str As String, ByVal file As String)
        Dim tmpStr As Array
        Dim i As Integer
        Dim TmpCom As String
        ' Empty pieces are skipped, so "a,,b" performs two separate mode-2 writes, "a" and then
        ' "b".
        tmpStr = Split(str, ",")
        For i = 0 To UBound(tmpStr)
            TmpCom = tmpStr(i)
            If Not TmpCom = "" Then
                RemDolist(file, TmpCom)
            End If
        Next
    End Sub
    '直接添加
    Private Sub AppDolist(ByVal TxtPath As String, ByVal TxtValue As String)
        ' A missing file is first created holding one empty line before PublicFn.writetext runs.
        ' AppDolist passes mode 1, while RemDolist passes mode 2.
        If Not PublicFn.blnFileExist(TxtPath) Then
            Dim ns As New IO.StreamWriter(TxtPath)
            ns.WriteLine("")
            ns.Close()
        End If
        PublicFn.writetext(TxtPath, 1, TxtValue)
    End Sub
    '进行处理之后添加
    Private Sub RemDolist(ByVal TxtPath As String, ByVal TxtValue As String)
        If Not PublicFn.blnFileExist(TxtPath) Then
            Dim ns As New IO.StreamWriter(TxtPath)
            ns.WriteLine("")
            ns.Close()
        End If
        PublicFn.writetext(TxtPath, 2, TxtValue)
    End Sub
End Class
