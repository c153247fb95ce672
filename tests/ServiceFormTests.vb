Imports work_plan_service

''' <summary>
''' Windows Forms needs a single-threaded apartment for the form and its message boxes.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ServiceFormTests
    Inherits ServiceTest
    ''' <summary>
    ''' Kept in a field so TearDown disposes the last started form even when an assertion fails.
    ''' </summary>
    Private form As Form1

    Private Function Start() As Form1
        form = New Form1
        ' Show raises Load; DoEvents then handles the messages it queued before any check runs.
        form.Show()
        Application.DoEvents()
        Return form
    End Function
    <TearDown>
    Public Sub CloseForm()
        If form IsNot Nothing Then form.Dispose()
        form = Nothing
    End Sub

    ''' <summary>
    ''' From the shipped settings: 8 and 30 show as 8点30分, smsmode 0 shows the queued mode, and 5000
    ''' and 10000 become the send and receive timer intervals. Port 3 and its model come from the
    ''' modem search.
    ''' </summary>
    <Test>
    Public Sub StartShowsSettingsAndStatusAndLogsIt()
        Dim f As Form1 = Start()
        Assert.That(f.Text, [Is].EqualTo("效能管理系统自动服务程序 V1.0"))
        Assert.That(f.NotifyIcon1.Text, [Is].EqualTo("效能管理系统自动服务程序"))
        Assert.That(f.kernelid.Text, [Is].EqualTo("软件版本：V1.0"))
        Assert.That({f.dbhost.Text, f.dbname.Text, f.dbuser.Text, f.dbpwd.Text, f.sdsmsmodeport_TextBox.Text}, [Is].EqualTo({"localhost", "workplan", "sa", "workplan", "0"}))
        Assert.That(SqlHelper.dbstring("select auto_service_time1 from renrelix_system_info where id=1"), [Is].Not.Null)
        Assert.That({f.ztinfo.Text, f.runtime.Text, f.smsmodeinfo.Text, f.smsjginfo.Text, f.resmsjginfo.Text, f.smssxinfo.Text, f.smsmodeportinfo.Text, f.smsmodemtypeinfo.Text}, _
                    [Is].EqualTo({"运行正常", "8点30分", "数据库缓存模式", "5000毫秒", "10000毫秒", "60分钟", "3", "STUB-GSM"}))
        Assert.That(f.messagekg.Checked And f.mailkg.Checked)
        Assert.That({f.autorunzt.Text, f.sendbydbzt.Text, f.forreceivesmszt.Text}, [Is].EqualTo({"运行", "运行", "运行"}))
        Assert.That(f.sendbydb.Interval = 5000 And f.forreceivesms.Interval = 10000 And f.forzt.Enabled)
        Assert.That(Logged("程序首次启动") + Logged("短信猫连接成功") + Logged("任务监测器激活"), [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub StatusRefreshFollowsSettingsAndStopsOnDatabaseFailure()
        Dim f As Form1 = Start()
        Dim before As String = SqlHelper.dbstring("select auto_service_time2 from renrelix_system_info where id=1")
        ' Waits over a second so the refreshed auto_service_time2 differs from the value read
        ' before.
        Threading.Thread.Sleep(1100)
        Settings("message_kg=0,mail_kg=0,txsjh=7,txsjm=5,smsmode=1,smssx=30,webname='测试系统'")
        f.rerunzt()
        Assert.That(SqlHelper.dbstring("select auto_service_time2 from renrelix_system_info where id=1"), [Is].Not.EqualTo(before))
        ' Hours and minutes are not zero-padded: txsjh 7 and txsjm 5 give 7点5分. webname feeds both
        ' the title and the tray text.
        Assert.That({f.runtime.Text, f.smsmodeinfo.Text, f.smssxinfo.Text, f.Text, f.NotifyIcon1.Text}, [Is].EqualTo({"7点5分", "即时发送模式", "30分钟", "测试系统自动服务程序 V1.0", "测试系统自动服务程序"}))
        Assert.That(f.messagekg.Checked Or f.mailkg.Checked, [Is].False)
        ' Instant mode keeps the send timer off, though the modem is online.
        Assert.That(f.sendbydb.Enabled Or Logged("短信缓存监测器被激活") > 1, [Is].False)
        Assert.That(f.forreceivesms.Enabled)
        ' A host where no server answers makes the next refresh fail.
        AccountConfig.dbcmd_acc("update config set dbhost='127.0.0.1,1' where id=1")
        f.rerunzt()
        ' The failed refresh stops the task monitor but leaves the other labels as they were.
        Assert.That(f.ztinfo.Text, [Is].EqualTo("因数据库异常而停止运行"))
        Assert.That(f.autorun.Enabled, [Is].False)
        Assert.That(f.autorunzt.Text, [Is].EqualTo("运行"), "labels keep the state of the last good refresh")
        Assert.That(Logged("重新加载运行状态时发生错误"), [Is].EqualTo(1))
        f.Dispose()
        ' Started with the database down, the service shows it stopped and recovers on a refresh.
        f = Start()
        Assert.That(f.ztinfo.Text, [Is].EqualTo("因数据库异常而停止运行"))
        Assert.That(Logged("读取软件版本时发生错误"), [Is].EqualTo(1))
        ' Restoring the host is enough: one rerunzt brings back normal status, the monitor and the
        ' modem port.
        AccountConfig.dbcmd_acc("update config set dbhost='localhost' where id=1")
        f.rerunzt()
        Assert.That(f.ztinfo.Text = "运行正常" And f.autorun.Enabled And f.smsmodeportinfo.Text = "3")
    End Sub

    <Test>
    Public Sub ReloadTestAndSaveConnectionSettings()
        Dim f As Form1 = Start()
        ' Button1 rereads the boxes from the config row, which was changed outside the form.
        AccountConfig.dbcmd_acc("update config set dbname='other' where id=1")
        f.Button1.PerformClick()
        Assert.That(f.dbname.Text, [Is].EqualTo("other"))
        f.dbname.Text = "workplan"
        ' Button2 tests the connection with the box values, before anything is saved.
        Assert.That(Dialog(AddressOf f.Button2.PerformClick), Does.Contain("数据连接成功"))
        f.dbhost.Text = "127.0.0.1,1"
        Assert.That(Dialog(AddressOf f.Button2.PerformClick), Does.Contain("数据连接失败"))
        ' A password holding a quote is saved and read back unchanged, and the saved dbname is the
        ' box value, not the one written to config.
        f.dbpwd.Text = "it's"
        f.dbhost.Text = "localhost"
        Assert.That(Dialog(AddressOf f.Button3.PerformClick), Does.Contain("数据库配置保存成功"))
        Assert.That(AccountConfig.dbstring_acc("select dbpwd from config where id=1"), [Is].EqualTo("it's"))
        Assert.That(AccountConfig.dbstring_acc("select dbname from config where id=1"), [Is].EqualTo("workplan"))
        Assert.That(f.autorun.Enabled, "the refresh after saving restarts the task monitor")
    End Sub

    <Test>
    Public Sub PortSaveChecksValueAndRedetects()
        Dim f As Form1 = Start()
        ' 300 is outside 0 to 256 and abc is no integer. Both are refused with a message, the
        ' button stays usable and config keeps port 0.
        f.sdsmsmodeport_TextBox.Text = "300"
        Assert.That(Dialog(AddressOf f.Button6.PerformClick), Does.Contain("0-256"))
        f.sdsmsmodeport_TextBox.Text = "abc"
        Assert.That(Dialog(AddressOf f.Button6.PerformClick), Does.Contain("必须为整数"))
        Assert.That(f.Button6.Enabled)
        Assert.That(AccountConfig.dbcount_acc("select smsmodeport from config where id=1"), [Is].EqualTo(0))
        ' SMS_STUB_PORT 7 is the port the detection should find, and the box also says 7. Saving
        ' stores 7, and the new detection shows it.
        Environment.SetEnvironmentVariable("SMS_STUB_PORT", "7")
        f.sdsmsmodeport_TextBox.Text = "7"
        Assert.That(Dialog(AddressOf f.Button6.PerformClick), Does.Contain("短信猫配置保存成功"))
        Assert.That(AccountConfig.dbcount_acc("select smsmodeport from config where id=1"), [Is].EqualTo(7))
        Assert.That(f.smsmodeportinfo.Text, [Is].EqualTo("7"))
    End Sub

    <Test>
    Public Sub RedetectGoesOfflineAndFindsModemBySearch()
        Dim f As Form1 = Start()
        ' SMS_STUB_PORT 0 is expected to make every port fail. Redetection then shows 脱机 and turns
        ' off both timers and the test-send button.
        Environment.SetEnvironmentVariable("SMS_STUB_PORT", "0")
        f.Button5.PerformClick()
        Assert.That(f.smsmodeportinfo.Text, [Is].EqualTo("脱机"))
        Assert.That(f.sendbydb.Enabled Or f.forreceivesms.Enabled Or f.Button4.Enabled, [Is].False)
        Assert.That(Logged("检测到短信猫掉线"), [Is].EqualTo(2))
        ' PerformClick on a disabled button raises no Click, so no box opens and Dialog returns
        ' Nothing.
        Assert.That(Dialog(AddressOf f.Button4.PerformClick), [Is].Null, "the send button is disabled offline")
        ' With the saved port still 0, the search over ports 1 to 256 finds 200, and both timers
        ' run again.
        Environment.SetEnvironmentVariable("SMS_STUB_PORT", "200")
        f.Button5.PerformClick()
        Assert.That(f.smsmodeportinfo.Text, [Is].EqualTo("200"))
        Assert.That(f.sendbydb.Enabled And f.forreceivesms.Enabled)
    End Sub

    <Test>
    Public Sub TestSmsChecksFieldsBusyAndOffline()
        ' The checks come in order: empty field, modem busy ([lock]), modem offline (smsonline),
        ' then the send itself.
        Dim f As Form1 = Start()
        f.testtel.Text = "13800000000"
        Assert.That(Dialog(AddressOf f.Button4.PerformClick), Does.Contain("必须填写"))
        f.testnr.Text = "测试短信"
        systemmod.lock = True
        Assert.That(Dialog(AddressOf f.Button4.PerformClick), Does.Contain("正在被其他功能所使用"))
        systemmod.lock = False
        systemmod.smsonline = False
        Assert.That(Dialog(AddressOf f.Button4.PerformClick), Does.Contain("短信猫掉线"))
        systemmod.smsonline = True
        Assert.That(Dialog(AddressOf f.Button4.PerformClick), Does.Contain("发送成功，耗时"))
        Assert.That(Sent(), [Is].EqualTo({"13800000000" & vbTab & "测试短信"}))
        Assert.That(systemmod.lock, [Is].False)
    End Sub

    <Test>
    Public Sub TrayMenuAndMinimiseShowHideAndExitIsLogged()
        ' Hide and show from the tray menu; show also returns the window to Normal.
        Dim f As Form1 = Start()
        Assert.That(f.NotifyIcon1.Visible And f.NotifyIcon1.Icon IsNot Nothing)
        f.隐藏ToolStripMenuItem.PerformClick()
        Assert.That(f.Visible, [Is].False)
        f.显示ToolStripMenuItem.PerformClick()
        Pump()
        Assert.That(f.Visible And f.WindowState = FormWindowState.Normal)
        ' Minimising hides the form once Pump has let the resize events run.
        f.WindowState = FormWindowState.Minimized
        Pump()
        Assert.That(f.Visible, [Is].False)
        ' Exit logs 程序关闭 and marks the modem offline.
        f.退出ToolStripMenuItem.PerformClick()
        Assert.That(Logged("程序关闭"), [Is].EqualTo(1))
        Assert.That(systemmod.smsonline, [Is].False)
    End Sub
End Class
