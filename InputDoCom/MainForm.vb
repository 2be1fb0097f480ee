' Takes free text and a set of suffixes, hands them to a DoLib.Latina running on a worker thread,
' and sorts each DoInfo it raises into one of two list views, keeping running counts in Label1.
' Every worker-thread callback (Settle, Text.MyEvent, FileToList.MyReturn) reaches the controls
' only through Me.Invoke. At load, getPara reads settings on another thread, and SetTxtBox applies
' them by key. One of them, PublicFn.DoReg_Page, is later joined to a name to open a page from the
' unregistered list.
Imports DoLib
Public Class MainForm
    Public Delegate Sub DelegateHandler(ByVal str As String)
    Public Delegate Sub DelegateHandlerLi(ByVal str As ArrayList)
    Public Delegate Sub DelegateHandlerDo(ByVal str As DoLib.DoInfo)
    ''' <summary>
    ''' ListI counts rows added to NewListView1 and NoRegNum counts rows added to NewListView2.
    ''' Neither is reset when a new run starts, so numbering and progress totals carry on across
    ''' runs.
    ''' </summary>
    Dim ListI As Integer = 0
    Dim NoRegNum As Integer = 0
    Dim NowName As String = ""
    Dim Ftype As String = "快捷标签: [全部] [数字] [字母] [声母] [韵母] "
    Dim fArr As Array = Split(Ftype, " ")
    ''' <summary>
    ''' Created empty so NewBtn3_Click has an instance to set flags on even before the first start.
    ''' </summary>
    Dim MyInput As New DoLib.Latina
    Dim MyDelegate As Threading.ThreadStart
    Dim MyThread As Threading.Thread
    Dim NowOpenUrl As String = ""
    Dim theBg As MoluForm.FormSet

    Public Sub New()
        InitializeComponent()
        AddHandler NewBtn1.Click, AddressOf NewBtn1_Click
        AddHandler NewListView2.ItemSelect, AddressOf NewListView2_ItemSelect
    End Sub

    ''' <summary>
    ''' 开始 and 继续: the words of the text with the chosen suffixes are queried on MyThread, and
    ''' each result comes back through MyInput_Settle.
    ''' </summary>
    Private Sub NewBtn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each click builds a new Latina from the current text and suffixes, so flags set later by
        ' NewBtn3_Click reach only this newest instance.
        MyInput = New DoLib.Latina(MytextBox1._text, MyComo1._selDo)
        AddHandler MyInput.Settle, AddressOf MyInput_Settle
        ' Resets the two flags that NewBtn3_Click sets, before the thread starts.
        MyInput._AppIsRun = True
        MyInput._RulePause = False
        MyDelegate = AddressOf MyInput.Getlist
        MyThread = New Threading.Thread(MyDelegate)
        MyThread.Start()
    End Sub

    ''' <summary>
    ''' Moves focus off MytextBox1 when the form background is clicked.
    ''' </summary>
    Private Sub MainForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Label1.Focus()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = PublicFn.Soft_Name
        ' A maximized window stays inside the primary screen's working area instead of covering
        ' the taskbar.
        Me.MaximizedBounds = Screen.PrimaryScreen.WorkingArea
        theBg = New MoluForm.FormSet(Me, True, Me.Text, True)
        ' Titles are pipe-separated; FillList supplies one cell per title, seven for this list and
        ' five for the other.
        NewListView1.AddTit("序号|域名|查询结果|注册时间|更新时间|到期时间|数据源")
        NewListView2.AddTit("序号|域名|查询结果|数据源|立即注册")
        '变量初始化
        Dim initComo As String = "COM,NET,INFO,ORG"
        MyComo1._CmList = initComo
        MytextBox1._text = "The Australian contribution to the Battle of Normandy involved more than 3,000 military personnel serving under British command, the majority from the Royal Australian Air Force (RAAF) (Australian members of No. 196 Squadron pictured). Others served with the Royal Navy and British Army. After participating in the Allied landings on 6 June 1944, Australian air force and army personnel fought in the subsequent Battle of Normandy between June and August 1944, and an RAAF fighter squadron operated from airfields in Normandy. Throughout the campaign, Australian airmen provided direct support to the Allied ground forces by attacking German military units and their supply lines, as well as forming part of the force which defended the beachhead from air attack. Australians also indirectly contributed to the campaign by attacking German submarines and ships which posed a threat to the invasion force. Australia's contribution to the fighting in Normandy is commemorated in memorials and cemeteries in London and Normandy. (Full article...)"
        ' getPara finishes on its own thread, so values it delivers can override the title and URL
        ' set during load.
        getPara()
        Try
            ' A failure to set the URL is ignored so loading completes.
            WebBox1._Url = PublicFn.Ad_Url
        Catch ex As Exception

        End Try
    End Sub

  
    Private Sub newLab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim re As String = DirectCast(sender, Label).Text
        Dim OldStr As String = MytextBox1._text
        ' InStr gives the 1-based position or 0, and non-zero counts as True, so only label texts
        ' containing "[" are appended.
        If InStr(re, "[") Then

            MytextBox1._text = OldStr + re
        End If

    End Sub
   
    ''' <summary>
    ''' Runs on the worker thread; Invoke blocks it until FillList has run on the UI thread, and any
    ''' exception from Invoke is dropped.
    ''' </summary>
    Private Sub MyInput_Settle(ByVal d As DoLib.DoInfo)
        '获取到数据
        Try
            Dim DM As New DelegateHandlerDo(AddressOf FillList)
            Me.Invoke(DM, d)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub FillList(ByVal D As DoLib.DoInfo)
        '增加数据到列表,然后翻页

        Dim List0() As String '已注册域名
        Dim List1() As String '未注册域名
        Try

            ' Any other IsReg value, including empty, counts as unregistered. For example, three
            ' matching results and two others give 已查询5条，已注册3个，未注册2个.
            If D.IsReg = "已被注册" Then
                ListI += 1
                List0 = New String() {ListI, D.Dname, D.IsReg, D.RegTime, D.UpTime, D.OverTime, D.Beian}
                NewListView1._WiList = List0
            Else
                '未注册
                NoRegNum += 1
                ' The last cell text must match the "点击注册" check in NewListView2_ItemSelect, or the
                ' register link does nothing.
                List1 = New String() {NoRegNum, D.Dname, D.IsReg, D.Beian, "点击注册"}
                NewListView2._WiList = List1
            End If
            Label1.Text = "进度：已查询" & ListI + NoRegNum & "条，已注册" & ListI & "个，未注册" & NoRegNum & "个"
        Catch ex As Exception
            ex = Nothing
            Exit Sub
        End Try

    End Sub

    Private Sub NewListView2_ItemSelect(ByVal d As DoLib.DoInfo, ByVal NowAct As String)
        If NowAct = "点击注册" Then
            ' The name is appended to DoReg_Page with no separator, so the configured page must
            ' end where the name belongs.
            PublicFn.OpenUrl(PublicFn.DoReg_Page + d.Dname)
        Else
            Exit Sub
        End If
    End Sub


    Private Sub NewBtn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn3.Click
        ' Only the current MyInput is flagged. The relabelled 继续 button runs NewBtn1_Click, which
        ' starts a new Latina from the text rather than resuming this one.
        MyInput._AppIsRun = False
        NewBtn1._bIco = My.Resources.sq_next_icon_16
        NewBtn1._MyLabelT = "继续"
        MyInput._RulePause = True
    End Sub

    Private Sub NewBtn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn4.Click
        '保存已注册的

        Me.NewListView1.SaveCsv("已注册域名")


    End Sub

    Private Sub NewBtn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn5.Click
        '保存未注册的
        Me.NewListView2.SaveCsv("未注册域名")
    End Sub

    Private Sub NewBtn5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn5.Load

    End Sub

    Private Sub MytextBox1_GetFous(ByVal got As Boolean) Handles MytextBox1.GetFous
        If got Then
            Me.MytextBox1.BringToFront()
            ' The box grows to 120 while focused and is brought in front of neighbouring controls;
            ' it returns to 31 otherwise.
            Me.MytextBox1.Height = 120
        Else
            Me.MytextBox1.Height = 31
        End If
    End Sub

    Private Sub MytextBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MytextBox1.Load

    End Sub

    Private Sub NewBtn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn2.Click
        Try
            Dim sFile As String = PublicFn.GetAs
            ' An empty path means no file was chosen, and nothing is read.
            If sFile <> "" Then
                Dim MyText As New Text(sFile)
                AddHandler MyText.MyEvent, AddressOf Gettext_MyEvent
                Dim MyDelegate As Threading.ThreadStart = AddressOf MyText.GetStr
                Dim MyThread As New Threading.Thread(MyDelegate)
                MyThread.Start()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' typ is not used; re replaces the text box contents on the UI thread.
    ''' </summary>
    Private Sub Gettext_MyEvent(ByVal typ As String, ByVal re As String)
        Dim DM As New DelegateHandler(AddressOf LoadFile)
        Me.Invoke(DM, re)
    End Sub
    Private Sub LoadFile(ByVal re As String)
        MytextBox1._text = re
    End Sub

    Private Sub NewBtn6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn6.Click
        MytextBox1._text = ""
    End Sub

    Private Sub getPara()
        Try
            ' Reads Age.dll from the startup folder; each key and value pair arrives through
            ' MyReturn on the worker thread.
            Dim MyText As New DoLib.FileToList(Application.StartupPath + "\Age.dll")
            AddHandler MyText.MyReturn, AddressOf GetAll_MyReturn
            Dim MyDelegate As Threading.ThreadStart = AddressOf MyText.GetList
            Dim MyThread As New Threading.Thread(MyDelegate)
            MyThread.Start()
        Catch ex As Exception

        End Try
    End Sub
    '获取下载地址
    Private Sub GetAll_MyReturn(ByVal lab As String, ByVal re As String)
        Dim DM As New SetTxt(AddressOf SetTxtBox)
        Me.Invoke(DM, lab, re)
    End Sub
    '显示与设置配置
    Public Delegate Sub SetTxt(ByVal lab As String, ByVal str As String)
    Private Sub SetTxtBox(ByVal lab As String, ByVal str As String)
        Try
            ' Unknown keys are ignored, and an error while applying a value is shown in a message
            ' box instead of being swallowed.
            Select Case lab
                Case "FreeInput_name"
                    theBg._SetTit = str
                Case "FreeInput_ad"
                    WebBox1._Url = str
                Case "DoReg_Page"
                    PublicFn.DoReg_Page = str
                Case Else
                    Return
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
