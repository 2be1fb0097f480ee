<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.NewListView1 = New Ctrls.NewListView()
        Me.MyComo1 = New Ctrls.MyComo()
        Me.NewBtn6 = New Ctrls.newBtn()
        Me.NewBtn2 = New Ctrls.newBtn()
        Me.NewBtn5 = New Ctrls.newBtn()
        Me.NewBtn4 = New Ctrls.newBtn()
        Me.NewBtn3 = New Ctrls.newBtn()
        Me.NewBtn1 = New Ctrls.newBtn()
        Me.MytextBox1 = New Ctrls.NewTextBox()
        Me.WebBox1 = New Ctrls.WebBox()
        Me.NewListView2 = New Ctrls.NewListView()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = Global.InputDoCom.My.Resources.Resources.FrameTop
        Me.PictureBox1.Location = New System.Drawing.Point(9, 130)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1052, 4)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(354, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 23)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "进度：已查询0条，已注册0个，未注册0个"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(20, 140)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.NewListView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.NewListView2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1028, 394)
        Me.SplitContainer1.SplitterDistance = 618
        Me.SplitContainer1.SplitterWidth = 10
        Me.SplitContainer1.TabIndex = 13
        '
        'NewListView1
        '
        Me.NewListView1._BoderColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.NewListView1._IsSel = False
        Me.NewListView1._WiList = New String(-1) {}
        Me.NewListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewListView1.Location = New System.Drawing.Point(0, 0)
        Me.NewListView1.Name = "NewListView1"
        Me.NewListView1.Size = New System.Drawing.Size(618, 394)
        Me.NewListView1.TabIndex = 1
        '
        'MyComo1
        '
        Me.MyComo1._CmList = "COM,NET,ORG,INFO"
        Me.MyComo1._MaxHi = "291"
        Me.MyComo1._selDo = ".COM"
        Me.MyComo1.Location = New System.Drawing.Point(19, 92)
        Me.MyComo1.Name = "MyComo1"
        Me.MyComo1.Size = New System.Drawing.Size(329, 33)
        Me.MyComo1.TabIndex = 4
        '
        'NewBtn6
        '
        Me.NewBtn6._bIco = CType(resources.GetObject("NewBtn6._bIco"), System.Drawing.Image)
        Me.NewBtn6._MyLabelT = "清除"
        Me.NewBtn6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn6.BackColor = System.Drawing.Color.White
        Me.NewBtn6.BackgroundImage = CType(resources.GetObject("NewBtn6.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn6.Location = New System.Drawing.Point(981, 55)
        Me.NewBtn6.Name = "NewBtn6"
        Me.NewBtn6.Size = New System.Drawing.Size(71, 38)
        Me.NewBtn6.TabIndex = 15
        '
        'NewBtn2
        '
        Me.NewBtn2._bIco = CType(resources.GetObject("NewBtn2._bIco"), System.Drawing.Image)
        Me.NewBtn2._MyLabelT = "导入"
        Me.NewBtn2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn2.BackColor = System.Drawing.Color.White
        Me.NewBtn2.BackgroundImage = CType(resources.GetObject("NewBtn2.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn2.Location = New System.Drawing.Point(916, 55)
        Me.NewBtn2.Name = "NewBtn2"
        Me.NewBtn2.Size = New System.Drawing.Size(71, 38)
        Me.NewBtn2.TabIndex = 14
        '
        'NewBtn5
        '
        Me.NewBtn5._bIco = CType(resources.GetObject("NewBtn5._bIco"), System.Drawing.Image)
        Me.NewBtn5._MyLabelT = "保存未注册域名"
        Me.NewBtn5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn5.BackColor = System.Drawing.Color.White
        Me.NewBtn5.BackgroundImage = CType(resources.GetObject("NewBtn5.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn5.Location = New System.Drawing.Point(917, 90)
        Me.NewBtn5.Name = "NewBtn5"
        Me.NewBtn5.Size = New System.Drawing.Size(136, 38)
        Me.NewBtn5.TabIndex = 9
        '
        'NewBtn4
        '
        Me.NewBtn4._bIco = CType(resources.GetObject("NewBtn4._bIco"), System.Drawing.Image)
        Me.NewBtn4._MyLabelT = "保存已注册域名"
        Me.NewBtn4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn4.BackColor = System.Drawing.Color.White
        Me.NewBtn4.BackgroundImage = CType(resources.GetObject("NewBtn4.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn4.Location = New System.Drawing.Point(787, 90)
        Me.NewBtn4.Name = "NewBtn4"
        Me.NewBtn4.Size = New System.Drawing.Size(136, 38)
        Me.NewBtn4.TabIndex = 8
        '
        'NewBtn3
        '
        Me.NewBtn3._bIco = CType(resources.GetObject("NewBtn3._bIco"), System.Drawing.Image)
        Me.NewBtn3._MyLabelT = "结束"
        Me.NewBtn3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn3.BackColor = System.Drawing.Color.White
        Me.NewBtn3.BackgroundImage = CType(resources.GetObject("NewBtn3.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn3.Location = New System.Drawing.Point(722, 90)
        Me.NewBtn3.Name = "NewBtn3"
        Me.NewBtn3.Size = New System.Drawing.Size(71, 38)
        Me.NewBtn3.TabIndex = 7
        '
        'NewBtn1
        '
        Me.NewBtn1._bIco = CType(resources.GetObject("NewBtn1._bIco"), System.Drawing.Image)
        Me.NewBtn1._MyLabelT = "开始"
        Me.NewBtn1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewBtn1.BackColor = System.Drawing.Color.White
        Me.NewBtn1.BackgroundImage = CType(resources.GetObject("NewBtn1.BackgroundImage"), System.Drawing.Image)
        Me.NewBtn1.Location = New System.Drawing.Point(657, 90)
        Me.NewBtn1.Name = "NewBtn1"
        Me.NewBtn1.Size = New System.Drawing.Size(71, 38)
        Me.NewBtn1.TabIndex = 5
        '
        'MytextBox1
        '
        Me.MytextBox1._text = ""
        Me.MytextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MytextBox1.BackColor = System.Drawing.Color.White
        Me.MytextBox1.BackgroundImage = CType(resources.GetObject("MytextBox1.BackgroundImage"), System.Drawing.Image)
        Me.MytextBox1.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MytextBox1.Location = New System.Drawing.Point(19, 58)
        Me.MytextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.MytextBox1.MinimumSize = New System.Drawing.Size(100, 18)
        Me.MytextBox1.Name = "MytextBox1"
        Me.MytextBox1.Size = New System.Drawing.Size(891, 31)
        Me.MytextBox1.TabIndex = 2
        '
        'WebBox1
        '
        Me.WebBox1._BoderColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.WebBox1._NewWindow = True
        Me.WebBox1._ShowBar = False
        Me.WebBox1._Url = "about:blank"
        Me.WebBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBox1.Location = New System.Drawing.Point(20, 544)
        Me.WebBox1.Name = "WebBox1"
        Me.WebBox1.Size = New System.Drawing.Size(1032, 29)
        Me.WebBox1.TabIndex = 16
        '
        'NewListView2
        '
        Me.NewListView2._BoderColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.NewListView2._IsSel = False
        Me.NewListView2._WiList = New String(-1) {}
        Me.NewListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewListView2.Location = New System.Drawing.Point(0, 0)
        Me.NewListView2.Name = "NewListView2"
        Me.NewListView2.Size = New System.Drawing.Size(400, 394)
        Me.NewListView2.TabIndex = 0
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1070, 599)
        Me.Controls.Add(Me.WebBox1)
        Me.Controls.Add(Me.MyComo1)
        Me.Controls.Add(Me.NewBtn6)
        Me.Controls.Add(Me.NewBtn2)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NewBtn5)
        Me.Controls.Add(Me.NewBtn4)
        Me.Controls.Add(Me.NewBtn3)
        Me.Controls.Add(Me.NewBtn1)
        Me.Controls.Add(Me.MytextBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "超级站-域名批量输入查询(VIP版)-您的支持我的动力"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MytextBox1 As Ctrls.NewTextBox
    Friend WithEvents MyComo1 As Ctrls.MyComo
    Friend WithEvents NewBtn1 As Ctrls.newBtn
    Friend WithEvents NewBtn3 As Ctrls.newBtn
    Friend WithEvents NewBtn4 As Ctrls.newBtn
    Friend WithEvents NewBtn5 As Ctrls.newBtn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents NewBtn2 As Ctrls.newBtn
    Friend WithEvents NewBtn6 As Ctrls.newBtn
    Friend WithEvents NewListView1 As Ctrls.NewListView
    Friend WithEvents WebBox1 As Ctrls.WebBox
    Friend WithEvents NewListView2 As Ctrls.NewListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader

End Class
