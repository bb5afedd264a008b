Partial Class MainForm
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents sqlpass As System.Windows.Forms.TextBox
    Friend WithEvents sqluser As System.Windows.Forms.TextBox
    Friend WithEvents sqlhost As System.Windows.Forms.TextBox
    Friend WithEvents sqlyw As System.Windows.Forms.RadioButton
    Friend WithEvents sqlys As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents NowMeg As System.Windows.Forms.Label
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents SqlList As System.Windows.Forms.ComboBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Button3 As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NowMeg = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SqlList = New System.Windows.Forms.ComboBox()
        Me.sqlpass = New System.Windows.Forms.TextBox()
        Me.sqluser = New System.Windows.Forms.TextBox()
        Me.sqlhost = New System.Windows.Forms.TextBox()
        Me.sqlyw = New System.Windows.Forms.RadioButton()
        Me.sqlys = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NowMeg)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.SqlList)
        Me.GroupBox1.Controls.Add(Me.sqlpass)
        Me.GroupBox1.Controls.Add(Me.sqluser)
        Me.GroupBox1.Controls.Add(Me.sqlhost)
        Me.GroupBox1.Controls.Add(Me.sqlyw)
        Me.GroupBox1.Controls.Add(Me.sqlys)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 264)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SQL Server Login"
        '
        'NowMeg
        '
        Me.NowMeg.Location = New System.Drawing.Point(192, 224)
        Me.NowMeg.Name = "NowMeg"
        Me.NowMeg.Size = New System.Drawing.Size(112, 23)
        Me.NowMeg.TabIndex = 14
        Me.NowMeg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.Location = New System.Drawing.Point(224, 192)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 23)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "退出(&X)"
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(96, 224)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 23)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "清理日志文件"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(96, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "登陆服务器"
        '
        'SqlList
        '
        Me.SqlList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SqlList.Enabled = False
        Me.SqlList.Location = New System.Drawing.Point(96, 152)
        Me.SqlList.Name = "SqlList"
        Me.SqlList.Size = New System.Drawing.Size(208, 20)
        Me.SqlList.TabIndex = 10
        '
        'sqlpass
        '
        Me.sqlpass.Enabled = False
        Me.sqlpass.Location = New System.Drawing.Point(96, 120)
        Me.sqlpass.Name = "sqlpass"
        Me.sqlpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.sqlpass.Size = New System.Drawing.Size(208, 21)
        Me.sqlpass.TabIndex = 9
        Me.sqlpass.Text = ""
        '
        'sqluser
        '
        Me.sqluser.Enabled = False
        Me.sqluser.Location = New System.Drawing.Point(96, 88)
        Me.sqluser.Name = "sqluser"
        Me.sqluser.Size = New System.Drawing.Size(208, 21)
        Me.sqluser.TabIndex = 8
        Me.sqluser.Text = "sa"
        '
        'sqlhost
        '
        Me.sqlhost.Location = New System.Drawing.Point(96, 56)
        Me.sqlhost.Name = "sqlhost"
        Me.sqlhost.Size = New System.Drawing.Size(208, 21)
        Me.sqlhost.TabIndex = 7
        Me.sqlhost.Text = "(local)"
        '
        'sqlyw
        '
        Me.sqlyw.Checked = True
        Me.sqlyw.Location = New System.Drawing.Point(200, 24)
        Me.sqlyw.Name = "sqlyw"
        Me.sqlyw.Size = New System.Drawing.Size(120, 24)
        Me.sqlyw.TabIndex = 6
        Me.sqlyw.TabStop = True
        Me.sqlyw.Text = "Window 集成验证"
        '
        'sqlys
        '
        Me.sqlys.Location = New System.Drawing.Point(96, 24)
        Me.sqlys.Name = "sqlys"
        Me.sqlys.TabIndex = 5
        Me.sqlys.Text = "Sql 帐户验证"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 23)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "验证方式"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "登陆密码"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "数据库"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "登陆帐户"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "服务器地址"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9})
        Me.MenuItem1.Text = "文件(&F)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "退出(&X)"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem7, Me.MenuItem4, Me.MenuItem6, Me.MenuItem8})
        Me.MenuItem2.Text = "帮助(&H)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "帮助主题(&H)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "检查更新(&U)"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Text = "官方网站(&S)"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 283)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StatusBar1.Size = New System.Drawing.Size(344, 22)
        Me.StatusBar1.TabIndex = 2
        Me.StatusBar1.Text = "示例软件 http://www.logtool.example "
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.Button3
        Me.ClientSize = New System.Drawing.Size(344, 305)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "示例日志清理工具 Ver 1.3  For Sql2000"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
