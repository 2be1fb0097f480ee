Imports InputDoCom

''' <summary>
''' The main window and its buttons, through MainForm as the program makes and joins it.
''' </summary>
Public Class ProgramTests
    Implements IDisposable
    Private Form As MainForm

    Public Sub New()
        StartServer()
        ' A fresh MainForm for each fact, shown and pumped once so its load code runs; Dispose
        ' closes it.
        Form = New MainForm()
        Form.Show()
        Application.DoEvents()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub

    Private Function Rows(ByVal list As Ctrls.NewListView) As List(Of String)
        ' Flattens each row of the NewListView's first child, the ListView, into its cell texts
        ' joined by "|".
        Return (From r As ListViewItem In CType(list.Controls(0), ListView).Items Select String.Join("|", From s As ListViewItem.ListViewSubItem In r.SubItems Select s.Text)).ToList()
    End Function
    Private Function Count() As Integer
        ' Total rows of both lists, meaning every name answered so far, whether registered or
        ' free.
        Return Rows(Form.NewListView1).Count + Rows(Form.NewListView2).Count
    End Function

    <Fact>
    Public Sub MainFormShowsListsSuffixesAndText()
        Dim heads = From c As ColumnHeader In CType(Form.NewListView1.Controls(0), ListView).Columns Select c.Text
        Assert.Equal("序号|域名|查询结果|注册时间|更新时间|到期时间|数据源", String.Join("|", heads))
        Assert.Equal(5, CType(Form.NewListView2.Controls(0), ListView).Columns.Count)
        Assert.Equal("COM,NET,INFO,ORG", Form.MyComo1._CmList)
        Assert.Equal(".COM", Form.MyComo1._selDo)
        Assert.StartsWith("The Australian contribution", Form.MytextBox1._text)
    End Sub

    <Fact>
    Public Sub StartSortsNamesIntoRegisteredAndFree()
        ' Three words times two suffixes gives six lookups; the punctuation is discarded and
        ' Москва becomes moskva.
        Form.MytextBox1._text = "Normandy, hello! Москва"
        Form.MyComo1._selDo = ".COM,.INFO"
        Press(Form.NewBtn1)
        Assert.True(WaitFor(Function() Count() = 6))
        ' For "1|normandy.com|…" the first bar is at 2, so Mid starts at 16, just past
        ' "normandy.com|", and the remainder begins at the verdict.
        Assert.Contains("已被注册|1998-04-14|2024-03-15|2029-04-13|normandy", Rows(Form.NewListView1).Select(Function(r) Mid(r, InStr(r, "|") + 14)))
        Assert.Equal(2, Rows(Form.NewListView1).Count)
        Assert.Contains("moskva.info|未被注册|москва|点击注册", Rows(Form.NewListView2).Select(Function(r) Mid(r, InStr(r, "|") + 1)))
        ' The label counts six queried, two registered and four free.
        Assert.Equal("进度：已查询6条，已注册2个，未注册4个", Form.Label1.Text)
    End Sub

    <Fact>
    Public Sub StopHaltsTheQueryAndContinueRunsItAgain()
        ' No text is set, so the form's default text is queried.
        Press(Form.NewBtn1)
        WaitFor(Function() Count() >= 3)
        Press(Form.NewBtn3)
        ' After NewBtn3 stops the run, the start button reads as continue.
        Assert.Equal("继续", Form.NewBtn1._MyLabelT)
        ' A condition that is never true makes WaitFor pump messages for two seconds, letting
        ' lookups already in flight land before the count is taken.
        WaitFor(Function() False, 2)
        Dim n As Integer = Count()
        WaitFor(Function() False, 2)
        Assert.Equal(n, Count())
        Assert.True(n < 20)
        Press(Form.NewBtn1)
        Assert.True(WaitFor(Function() Count() > n + 2))
        ' Stopped again so Dispose closes the form with no query running.
        Press(Form.NewBtn3)
    End Sub

    <Fact>
    Public Sub SettingsFromAgeDllAndTheRegisterLink()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "reg" & Now.Ticks)
        IO.Directory.CreateDirectory(dir)
        ' The register link joins DoReg_Page with the name, so clicking free.com runs the script
        ' named page-free.com.
        IO.File.WriteAllText(dir & "/page-free.com", "#!/bin/sh" & vbLf & "touch " & dir & "/opened" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & dir & "/page-free.com").WaitForExit()
        Dim age As String = IO.Path.Combine(Application.StartupPath, "Age.dll")
        ' Age.dll beside the program holds the settings MainForm reads; it is deleted in Finally
        ' so other facts see the defaults.
        Dim des As New DoLib.MyDes("FreeInput_name≡域名查询" & vbCrLf & "FreeInput_ad≡http://ad.example/" & vbCrLf & "DoReg_Page≡" & dir & "/page-", age)
        des.WriteStr()
        Try
            Dim f As New MainForm()
            f.Show()
            ' Settings arrive after Show, so the value of PublicFn.DoReg_Page is waited for.
            Assert.True(WaitFor(Function() PublicFn.DoReg_Page = dir & "/page-"))
            Assert.Equal("域名查询", f.Text)
            Assert.Equal("http://ad.example/", f.WebBox1._Url)
            f.NewListView2._WiList = New String() {"1", "free.com", "未被注册", "free", "点击注册"}
            Dim list As ListView = CType(f.NewListView2.Controls(0), ListView)
            Dim cell As Rectangle = list.Items(0).SubItems(4).Bounds
            ' The click is aimed 5 pixels inside the fifth cell, the register column, and
            ' OnMouseClick is raised directly on the ListView.
            Press(list, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 5, cell.Y + 5, 0))
            Assert.True(WaitFor(Function() IO.File.Exists(dir & "/opened"), 5))
            f.Close()
        Finally
            IO.File.Delete(age)
        End Try
    End Sub

    <Fact>
    Public Sub PublicFnMakesFoldersWritesReadsAndDecodes()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "fn" & Now.Ticks)
        ' BulidFord creates nested folders in one call.
        PublicFn.BulidFord(dir & "/a/b")
        Assert.True(IO.Directory.Exists(dir & "/a/b"))
        ' writetext returns "OK", and GetStrL then reads the single line x followed by RunOver.
        Assert.Equal("OK", PublicFn.writetext(dir & "/a/b/x.txt", 2, "x"))
        Dim lines As New List(Of String)
        Dim t As New InputDoCom.Text(dir & "/a/b/x.txt")
        AddHandler t.MyEvent, Sub(k, v) lines.Add(k & ":" & v)
        t.GetStrL()
        Assert.Equal(New String() {"GetStr:x", "RunOver:"}, lines)
        Assert.Equal("OK", PublicFn.writetext(dir & "/a/b/x.txt", 1, "y"))
        ' "+" becomes a space and %62 becomes "b", while "100%" stays as it is because no hex pair
        ' follows the percent sign.
        Assert.Equal("100% a b", PublicFn.URLDecode("100%+a+%62"))
        Assert.Equal(3, PublicVal.MinLen)
    End Sub

    ''' <summary>
    ''' Answers the next file dialog with the file name given.
    ''' </summary>
    Private Sub Answer(ByVal file As String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' ShowDialog blocks the caller, but the timer still ticks inside
                               ' the dialog's message loop, polling every 200 ms for the open form
                               ' that has an AcceptButton.
                               Dim d As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.AcceptButton IsNot Nothing)
                               If d Is Nothing Then Exit Sub
                               t.Stop()
                               ' The last ComboBox in the dialog takes the file name.
                               d.Controls.Cast(Of Control).Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = file
                               CType(d.AcceptButton, Button).PerformClick()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub SaveWritesTheRowsAsCsv()
        Form.NewListView2._WiList = New String() {"1", "a.com", "未被注册", "a,b", "点击注册"}
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "free" & Now.Ticks & ".csv")
        Answer(file)
        Press(Form.NewBtn5)
        ' The header row comes first, and the field that holds a comma is quoted.
        Assert.Equal(New String() {"序号,域名,查询结果,数据源,立即注册", "1,a.com,未被注册,""a,b"",点击注册"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub ImportLoadsAFileClearEmptiesAndTheBoxGrowsWhileFocused()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "words" & Now.Ticks & ".txt")
        ' Leading and trailing spaces are expected to be trimmed, and the CrLf to become a bare LF
        ' in the box.
        IO.File.WriteAllText(file, " abc def" & vbCrLf & "ghi ")
        Answer(file)
        Press(Form.NewBtn2)
        Assert.True(WaitFor(Function() Form.MytextBox1._text = "abc def" & vbLf & "ghi"))
        Press(Form.NewBtn6)
        Assert.Equal("", Form.MytextBox1._text)
        ' Entering the inner box grows the control to 120 pixels, and leaving it returns it to 31.
        Press(Form.MytextBox1.Controls(0), "OnEnter")
        Assert.Equal(120, Form.MytextBox1.Height)
        Press(Form.MytextBox1.Controls(0), "OnLeave")
        Assert.Equal(31, Form.MytextBox1.Height)
    End Sub
End Class
