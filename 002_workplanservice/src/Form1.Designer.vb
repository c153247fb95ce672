<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.退出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dbhost = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.dbpwd = New System.Windows.Forms.TextBox()
        Me.dbuser = New System.Windows.Forms.TextBox()
        Me.dbname = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.resmsjginfo = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.forreceivesmszt = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.smsmodemtypeinfo = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.smsmodeportinfo = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.smssxinfo = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.smsjginfo = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.sendbydbzt = New System.Windows.Forms.Label()
        Me.autorunzt = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.smsmodeinfo = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ztinfo = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.runtime = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.mailkg = New System.Windows.Forms.CheckBox()
        Me.messagekg = New System.Windows.Forms.CheckBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.forzt = New System.Windows.Forms.Timer(Me.components)
        Me.autorun = New System.Windows.Forms.Timer(Me.components)
        Me.sendbydb = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.testtel = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.testnr = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.forreceivesms = New System.Windows.Forms.Timer(Me.components)
        Me.kernelid = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.sdsmsmodeport_TextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip2
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "效能管理系统自动服务程序"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.显示ToolStripMenuItem, Me.隐藏ToolStripMenuItem, Me.退出ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(101, 70)
        '
        '显示ToolStripMenuItem
        '
        Me.显示ToolStripMenuItem.Name = "显示ToolStripMenuItem"
        Me.显示ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.显示ToolStripMenuItem.Text = "显示"
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '退出ToolStripMenuItem
        '
        Me.退出ToolStripMenuItem.Name = "退出ToolStripMenuItem"
        Me.退出ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.退出ToolStripMenuItem.Text = "退出"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "服务器地址或名称"
        '
        'dbhost
        '
        Me.dbhost.Location = New System.Drawing.Point(115, 28)
        Me.dbhost.Name = "dbhost"
        Me.dbhost.Size = New System.Drawing.Size(129, 21)
        Me.dbhost.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.dbpwd)
        Me.GroupBox1.Controls.Add(Me.dbuser)
        Me.GroupBox1.Controls.Add(Me.dbname)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dbhost)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 149)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "数据库配置"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(262, 107)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "保存配置"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(262, 68)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "测试连接"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(262, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "重新载入"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'dbpwd
        '
        Me.dbpwd.Location = New System.Drawing.Point(114, 109)
        Me.dbpwd.Name = "dbpwd"
        Me.dbpwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.dbpwd.Size = New System.Drawing.Size(130, 21)
        Me.dbpwd.TabIndex = 7
        '
        'dbuser
        '
        Me.dbuser.Location = New System.Drawing.Point(114, 82)
        Me.dbuser.Name = "dbuser"
        Me.dbuser.Size = New System.Drawing.Size(130, 21)
        Me.dbuser.TabIndex = 6
        '
        'dbname
        '
        Me.dbname.Location = New System.Drawing.Point(114, 55)
        Me.dbname.Name = "dbname"
        Me.dbname.Size = New System.Drawing.Size(130, 21)
        Me.dbname.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(43, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "数据库密码"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "数据库用户名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(43, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "数据库名称"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.resmsjginfo)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.forreceivesmszt)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.smsmodemtypeinfo)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.smsmodeportinfo)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.smssxinfo)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.smsjginfo)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.sendbydbzt)
        Me.GroupBox2.Controls.Add(Me.autorunzt)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.smsmodeinfo)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.ztinfo)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.runtime)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.mailkg)
        Me.GroupBox2.Controls.Add(Me.messagekg)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 171)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 241)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "运行状态"
        '
        'resmsjginfo
        '
        Me.resmsjginfo.AutoSize = True
        Me.resmsjginfo.Location = New System.Drawing.Point(120, 119)
        Me.resmsjginfo.Name = "resmsjginfo"
        Me.resmsjginfo.Size = New System.Drawing.Size(53, 12)
        Me.resmsjginfo.TabIndex = 25
        Me.resmsjginfo.Text = "无法识别"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 119)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(113, 12)
        Me.Label16.TabIndex = 24
        Me.Label16.Text = "接收短信间隔时间："
        '
        'forreceivesmszt
        '
        Me.forreceivesmszt.AutoSize = True
        Me.forreceivesmszt.Location = New System.Drawing.Point(296, 88)
        Me.forreceivesmszt.Name = "forreceivesmszt"
        Me.forreceivesmszt.Size = New System.Drawing.Size(29, 12)
        Me.forreceivesmszt.TabIndex = 23
        Me.forreceivesmszt.Text = "未知"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(214, 88)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(89, 12)
        Me.Label17.TabIndex = 22
        Me.Label17.Text = "短信接收服务："
        '
        'smsmodemtypeinfo
        '
        Me.smsmodemtypeinfo.AutoSize = True
        Me.smsmodemtypeinfo.Location = New System.Drawing.Point(284, 148)
        Me.smsmodemtypeinfo.Name = "smsmodemtypeinfo"
        Me.smsmodemtypeinfo.Size = New System.Drawing.Size(29, 12)
        Me.smsmodemtypeinfo.TabIndex = 21
        Me.smsmodemtypeinfo.Text = "未知"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(214, 148)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(77, 12)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "短信猫型号："
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(267, 19)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(69, 23)
        Me.Button5.TabIndex = 18
        Me.Button5.Text = "重新识别"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'smsmodeportinfo
        '
        Me.smsmodeportinfo.AutoSize = True
        Me.smsmodeportinfo.Location = New System.Drawing.Point(296, 119)
        Me.smsmodeportinfo.Name = "smsmodeportinfo"
        Me.smsmodeportinfo.Size = New System.Drawing.Size(29, 12)
        Me.smsmodeportinfo.TabIndex = 17
        Me.smsmodeportinfo.Text = "未知"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(214, 119)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 12)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "短信猫端口号："
        '
        'smssxinfo
        '
        Me.smssxinfo.AutoSize = True
        Me.smssxinfo.Location = New System.Drawing.Point(120, 148)
        Me.smssxinfo.Name = "smssxinfo"
        Me.smssxinfo.Size = New System.Drawing.Size(53, 12)
        Me.smssxinfo.TabIndex = 15
        Me.smssxinfo.Text = "无法识别"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 148)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(113, 12)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "缓存短信失效时间："
        '
        'smsjginfo
        '
        Me.smsjginfo.AutoSize = True
        Me.smsjginfo.Location = New System.Drawing.Point(144, 88)
        Me.smsjginfo.Name = "smsjginfo"
        Me.smsjginfo.Size = New System.Drawing.Size(53, 12)
        Me.smsjginfo.TabIndex = 13
        Me.smsjginfo.Text = "无法识别"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 88)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(137, 12)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "缓存发送短信间隔时间："
        '
        'sendbydbzt
        '
        Me.sendbydbzt.AutoSize = True
        Me.sendbydbzt.Location = New System.Drawing.Point(296, 58)
        Me.sendbydbzt.Name = "sendbydbzt"
        Me.sendbydbzt.Size = New System.Drawing.Size(29, 12)
        Me.sendbydbzt.TabIndex = 11
        Me.sendbydbzt.Text = "未知"
        '
        'autorunzt
        '
        Me.autorunzt.AutoSize = True
        Me.autorunzt.Location = New System.Drawing.Point(296, 28)
        Me.autorunzt.Name = "autorunzt"
        Me.autorunzt.Size = New System.Drawing.Size(29, 12)
        Me.autorunzt.TabIndex = 10
        Me.autorunzt.Text = "未知"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(214, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 12)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "短信监测服务："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(214, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 12)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "任务监测服务："
        '
        'smsmodeinfo
        '
        Me.smsmodeinfo.AutoSize = True
        Me.smsmodeinfo.Location = New System.Drawing.Point(95, 58)
        Me.smsmodeinfo.Name = "smsmodeinfo"
        Me.smsmodeinfo.Size = New System.Drawing.Size(53, 12)
        Me.smsmodeinfo.TabIndex = 7
        Me.smsmodeinfo.Text = "无法识别"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 12)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "短息发送模式："
        '
        'ztinfo
        '
        Me.ztinfo.AutoSize = True
        Me.ztinfo.Location = New System.Drawing.Point(120, 28)
        Me.ztinfo.Name = "ztinfo"
        Me.ztinfo.Size = New System.Drawing.Size(53, 12)
        Me.ztinfo.TabIndex = 5
        Me.ztinfo.Text = "无法识别"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "自动服务程序状态："
        '
        'runtime
        '
        Me.runtime.AutoSize = True
        Me.runtime.Location = New System.Drawing.Point(120, 178)
        Me.runtime.Name = "runtime"
        Me.runtime.Size = New System.Drawing.Size(53, 12)
        Me.runtime.TabIndex = 3
        Me.runtime.Text = "无法获取"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 178)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(113, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "每日自动提醒时间："
        '
        'mailkg
        '
        Me.mailkg.AutoSize = True
        Me.mailkg.Enabled = False
        Me.mailkg.Location = New System.Drawing.Point(216, 207)
        Me.mailkg.Name = "mailkg"
        Me.mailkg.Size = New System.Drawing.Size(120, 16)
        Me.mailkg.TabIndex = 1
        Me.mailkg.Text = "启用邮件发送功能"
        Me.mailkg.UseVisualStyleBackColor = True
        '
        'messagekg
        '
        Me.messagekg.AutoSize = True
        Me.messagekg.Enabled = False
        Me.messagekg.Location = New System.Drawing.Point(14, 207)
        Me.messagekg.Name = "messagekg"
        Me.messagekg.Size = New System.Drawing.Size(120, 16)
        Me.messagekg.TabIndex = 0
        Me.messagekg.Text = "启用短信发送功能"
        Me.messagekg.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(261, 105)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 23)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "短信发送"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'forzt
        '
        Me.forzt.Interval = 60000
        '
        'autorun
        '
        Me.autorun.Interval = 60000
        '
        'sendbydb
        '
        Me.sendbydb.Interval = 60000
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.sdsmsmodeport_TextBox)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.testtel)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.testnr)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 421)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 140)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "短信猫配置"
        '
        'testtel
        '
        Me.testtel.Location = New System.Drawing.Point(70, 106)
        Me.testtel.Name = "testtel"
        Me.testtel.Size = New System.Drawing.Size(185, 21)
        Me.testtel.TabIndex = 18
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 110)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 17
        Me.Label14.Text = "收信号码"
        '
        'testnr
        '
        Me.testnr.Location = New System.Drawing.Point(70, 50)
        Me.testnr.Multiline = True
        Me.testnr.Name = "testnr"
        Me.testnr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.testnr.Size = New System.Drawing.Size(266, 45)
        Me.testnr.TabIndex = 16
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "短信内容"
        '
        'forreceivesms
        '
        '
        'kernelid
        '
        Me.kernelid.AutoSize = True
        Me.kernelid.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.kernelid.Location = New System.Drawing.Point(266, 564)
        Me.kernelid.Name = "kernelid"
        Me.kernelid.Size = New System.Drawing.Size(47, 12)
        Me.kernelid.TabIndex = 12
        Me.kernelid.Text = "Label18"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(11, 26)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "端口配置"
        '
        'sdsmsmodeport_TextBox
        '
        Me.sdsmsmodeport_TextBox.Location = New System.Drawing.Point(70, 20)
        Me.sdsmsmodeport_TextBox.Name = "sdsmsmodeport_TextBox"
        Me.sdsmsmodeport_TextBox.Size = New System.Drawing.Size(42, 21)
        Me.sdsmsmodeport_TextBox.TabIndex = 20
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label19.Location = New System.Drawing.Point(157, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(107, 12)
        Me.Label19.TabIndex = 21
        Me.Label19.Text = "（0-256,0为自动）"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(118, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(39, 23)
        Me.Button6.TabIndex = 26
        Me.Button6.Text = "保存"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 581)
        Me.Controls.Add(Me.kernelid)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "效能管理系统自动服务程序"
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dbhost As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dbpwd As System.Windows.Forms.TextBox
    Friend WithEvents dbuser As System.Windows.Forms.TextBox
    Friend WithEvents dbname As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents mailkg As System.Windows.Forms.CheckBox
    Friend WithEvents messagekg As System.Windows.Forms.CheckBox
    Friend WithEvents forzt As System.Windows.Forms.Timer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents runtime As System.Windows.Forms.Label
    Friend WithEvents autorun As System.Windows.Forms.Timer
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ztinfo As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 隐藏ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 退出ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents sendbydb As System.Windows.Forms.Timer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents smsmodeinfo As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents autorunzt As System.Windows.Forms.Label
    Friend WithEvents sendbydbzt As System.Windows.Forms.Label
    Friend WithEvents smssxinfo As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents smsjginfo As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents smsmodeportinfo As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents testtel As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents testnr As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents smsmodemtypeinfo As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents forreceivesms As System.Windows.Forms.Timer
    Friend WithEvents forreceivesmszt As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents resmsjginfo As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents kernelid As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents sdsmsmodeport_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button

End Class
