' Runs the tray-resident control window for an automatic service that sends and receives text
' messages through a serial modem and runs scheduled tasks against a remote SQL Server database.
' On load it reads the local configuration, records a start time in the remote database, probes
' the modem, and then relies on the forzt timer calling rerunzt repeatedly. rerunzt is the single
' place that turns the autorun, sendbydb and forreceivesms timers on or off from database settings
' and modem state. Each of those timers hands its work to a new background thread in systemmod.
' The shared smsonline and [lock] flags coordinate manual modem use with that background work.
Imports work_plan_service.systemmod
Imports work_plan_service.SqlHelper
Imports work_plan_service.AccountConfig
Imports work_plan_service.SmsGateway
Imports System.Threading
Imports System.Data.SqlClient
Public Class Form1
    ''' <summary>
    ''' Order matters here: the configuration is loaded and the flags are reset before the modem is
    ''' probed, and the first rerunzt pass runs before forzt starts repeating it. A database failure
    ''' while recording the start time is only logged, and smsonline then stays False.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            kernelid.Text = "软件版本：V" & kernel()
            Me.Text = Me.Text & " V" & kernel()
        Catch ex As Exception
            systemmod.log("错误", "程序首次启动时读取软件版本时发生错误", ex.Message())
        End Try
        ' Fills the connection fields from the local configuration so they show the stored values.
        reloadconfig()
        [lock] = False
        smsonline = False
        Try
            ' Writes the start time into auto_service_time1; rerunzt later refreshes
            ' auto_service_time2 on every pass.
            SqlHelper.ExecuteCommand("update renrelix_system_info set auto_service_time1='" & Now() & "' where id=1")
            smsonline = systemmod.getsmsmodeport()
            systemmod.log("提示", "程序首次启动", "")
        Catch ex As Exception
            systemmod.log("错误", "程序首次启动时向远程数据库登记连接时间时发生错误", ex.Message())
        End Try
        If smsonline = True Then
            systemmod.log("提示", "短信猫连接成功", "")
        Else
            systemmod.log("错误", "短信猫连接失败", "")
        End If
        rerunzt()
        forzt.Enabled = True
    End Sub
    ''' <summary>
    ''' Copies row id=1 of the local configuration into the text boxes and into the shared
    ''' sdsmsmodeport value. If any read fails, the fields read before the failure keep their new
    ''' values and the rest keep their old ones.
    ''' </summary>
    Sub reloadconfig()

        Try
            dbhost.Text = AccountConfig.dbstring_acc("select dbhost from config where id=1")
            dbname.Text = AccountConfig.dbstring_acc("select dbname from config where id=1")
            dbuser.Text = AccountConfig.dbstring_acc("select dbuser from config where id=1")
            dbpwd.Text = AccountConfig.dbstring_acc("select dbpwd from config where id=1")
            sdsmsmodeport = AccountConfig.dbcount_acc("select smsmodeport from config where id=1")
            sdsmsmodeport_TextBox.Text = sdsmsmodeport
        Catch ex As Exception
            systemmod.log("错误", "加载远程数据库配置时发生错误，涉及函数（过程）reloadconfig", ex.Message())
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the Enabled state of the three worker timers into their status labels, red "停止" for
    ''' off and blue "运行" for on.
    ''' </summary>
    Sub jzfwzt()
        If autorun.Enabled = False Then
            autorunzt.ForeColor = Color.Red
            autorunzt.Text = "停止"
        Else
            autorunzt.ForeColor = Color.Blue
            autorunzt.Text = "运行"
        End If
        If sendbydb.Enabled = False Then
            sendbydbzt.ForeColor = Color.Red
            sendbydbzt.Text = "停止"
        Else
            sendbydbzt.ForeColor = Color.Blue
            sendbydbzt.Text = "运行"
        End If
        If forreceivesms.Enabled = False Then
            forreceivesmszt.ForeColor = Color.Red
            forreceivesmszt.Text = "停止"
        Else
            forreceivesmszt.ForeColor = Color.Blue
            forreceivesmszt.Text = "运行"
        End If
    End Sub
    ''' <summary>
    ''' Heartbeat and state reconciliation, run at load, on each forzt tick and after settings
    ''' change. It refreshes auto_service_time2, probes the modem again only while it is offline,
    ''' and shows the current switches, schedule and intervals. It then sets each worker timer from
    ''' the send mode and the modem port. Any exception stops autorun and marks the service as
    ''' halted; the next successful pass turns autorun back on.
    ''' </summary>
    Sub rerunzt()
        Try
            SqlHelper.ExecuteCommand("update renrelix_system_info set auto_service_time2='" & Now() & "' where id=1")
            If smsonline = False Then
                smsonline = systemmod.getsmsmodeport()
            End If
            ' Called at the start so the labels are filled even if a later step throws, and again
            ' at the end after the timers may have changed.
            jzfwzt()
            If systemmod.message_kg() = True Then
                messagekg.Checked = True
            Else
                messagekg.Checked = False
            End If
            If systemmod.mail_kg() = True Then
                mailkg.Checked = True
            Else
                mailkg.Checked = False
            End If
            runtime.Text = systemmod.txsjh() & "点" & systemmod.txsjm() & "分"
            Me.Text = systemmod.webname() & "自动服务程序 V" & kernel()
            NotifyIcon1.Text = systemmod.webname() & "自动服务程序"
            ztinfo.Text = "运行正常"
            ztinfo.ForeColor = System.Drawing.Color.Blue
            If autorun.Enabled = False Then
                autorun.Enabled = True
                systemmod.log("提示", "任务监测器激活", "")
            End If
            ' The intervals are reapplied on every pass, so edits to the database settings take
            ' effect without a restart.
            sendbydb.Interval = systemmod.smsjg()
            forreceivesms.Interval = systemmod.resmsjg()
            ' In database-cache mode the queue timer starts only when the modem is online. In
            ' immediate mode the queue timer is always stopped.
            Select Case smsmode()
                Case smsmodemode.sendbydb
                    smsmodeinfo.Text = "数据库缓存模式"
                    If sendbydb.Enabled = False And smsonline = True Then
                        sendbydb.Enabled = True
                        systemmod.log("提示", "检测到短信猫在线，短信缓存监测器被激活", "")
                    End If
                Case smsmodemode.sendbyrt
                    smsmodeinfo.Text = "即时发送模式"
                    If sendbydb.Enabled = True Then
                        sendbydb.Enabled = False
                        systemmod.log("提示", "即时发送模式，短信缓存监测器被关闭", "")
                    End If
            End Select
            smsjginfo.Text = systemmod.smsjg() & "毫秒"
            resmsjginfo.Text = systemmod.resmsjg() & "毫秒"
            smssxinfo.Text = systemmod.smssx() & "分钟"
            ' Port 0 is treated as offline: both modem timers and the test-send button are
            ' disabled. Any other port enables receiving, but enables the queue timer only in
            ' database-cache mode.
            If systemmod.smsmodeport() = 0 Then
                smsmodeportinfo.Text = "脱机"
                smsmodeportinfo.ForeColor = System.Drawing.Color.Red
                Button4.Enabled = False
                If sendbydb.Enabled = True Then
                    sendbydb.Enabled = False
                    systemmod.log("错误", "检测到短信猫掉线，短信缓存监测器被关闭", "")
                End If
                If forreceivesms.Enabled = True Then
                    forreceivesms.Enabled = False
                    systemmod.log("错误", "检测到短信猫掉线，短信接收监测器被关闭", "")
                End If
            Else
                smsmodeportinfo.Text = systemmod.smsmodeport()
                smsmodeportinfo.ForeColor = System.Drawing.Color.Black
                Button4.Enabled = True
                If sendbydb.Enabled = False And smsmode() = smsmodemode.sendbydb Then
                    sendbydb.Enabled = True
                    systemmod.log("提示", "检测到短信猫在线，短信缓存监测器被激活", "")
                End If
                If forreceivesms.Enabled = False Then
                    forreceivesms.Enabled = True
                    systemmod.log("提示", "检测到短信猫在线，短信接收监测器被激活", "")
                End If
            End If
            smsmodemtypeinfo.Text = systemmod.smsmodemtype()
            jzfwzt()
        Catch ex As Exception
            ztinfo.Text = "因数据库异常而停止运行"
            ztinfo.ForeColor = Color.Red
            If autorun.Enabled = True Then
                autorun.Enabled = False
            End If
            systemmod.log("错误", "重新加载运行状态时发生错误，涉及函数（过程）rerunzt", ex.Message())
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        reloadconfig()
    End Sub


    ''' <summary>
    ''' Stops autorun and sendbydb before writing, so those timers start no new worker threads while
    ''' the settings change; rerunzt then turns them back on from the new state. Doubling each
    ''' single quote keeps the typed text inside the SQL string literal.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        autorun.Enabled = False
        sendbydb.Enabled = False
        AccountConfig.dbcmd_acc("update config set dbhost='" & Replace(dbhost.Text, "'", "''") & "',dbname='" & Replace(dbname.Text, "'", "''") & "',dbuser='" & Replace(dbuser.Text, "'", "''") & "',dbpwd='" & Replace(dbpwd.Text, "'", "''") & "' where id=1")
        rerunzt()
        MessageBox.Show("数据库配置保存成功。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Toggles between the tray and the window. Setting TopMost to True and then False brings the
    ''' window to the front without leaving it always on top.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        If Me.Visible = False Then
            Me.Visible = True
            WindowState = FormWindowState.Normal
            TopMost = True
            TopMost = False
        Else
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Tests the values currently in the text boxes, not the saved ones, by opening a connection
    ''' and counting rows in renrelix_system_info. The inner Finally closes the connection even when
    ''' the query throws. The button is re-enabled on both the success path and the failure path.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim sqlconnstr As String = "data source=" & dbhost.Text & ";initial catalog=" & dbname.Text & ";user id=" & dbuser.Text & ";password=" & dbpwd.Text & ";Max Pool Size=512;Min Pool Size=5"
        Try
            Button2.Enabled = False
            Dim sqlcon As New SqlConnection(sqlconnstr)
            sqlcon.Open()
            Try
                Dim sqlcmd As New SqlCommand("select count(*) from renrelix_system_info", sqlcon)
                sqlcmd.ExecuteScalar()
                sqlcmd.Dispose()
            Finally
                sqlcon.Close()
                sqlcon.Dispose()
            End Try
            MessageBox.Show("数据连接成功。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Button2.Enabled = True
        Catch ex As Exception
            MessageBox.Show("数据连接失败。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Button2.Enabled = True
        End Try
    End Sub

    Private Sub forzt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles forzt.Tick
        rerunzt()
    End Sub

    ''' <summary>
    ''' Each tick starts one thread for autotask and one for autosmsplan, without waiting for
    ''' threads from earlier ticks. Background threads do not keep the process alive after the form
    ''' closes.
    ''' </summary>
    Private Sub autorun_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autorun.Tick
        Try
            Dim thread As New Thread(AddressOf systemmod.autotask)
            thread.IsBackground = True
            thread.Start()
            Dim thread2 As New Thread(AddressOf systemmod.autosmsplan)
            thread2.IsBackground = True
            thread2.Start()
        Catch ex As Exception
            systemmod.log("错误", "自动监测器autorun触发失败", ex.Message())
        End Try
    End Sub

    Private Sub 显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示ToolStripMenuItem.Click
        Me.Visible = True
        WindowState = FormWindowState.Normal
        TopMost = True
        TopMost = False
    End Sub

    Private Sub 隐藏ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 隐藏ToolStripMenuItem.Click
        Me.Visible = False
    End Sub

    Private Sub 退出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 退出ToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Manual test send. It refuses to run while [lock] is set or the modem is offline, then holds
    ''' [lock] for the whole attempt. The send exception is caught inside, so the lock and the
    ''' button are released on every path, including the validation failure.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If [lock] = True Then
            MessageBox.Show("短信猫正在被其他功能所使用，请重试", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If systemmod.smsonline = False Then
            MessageBox.Show("短信猫掉线，请检查短信猫连接情况", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        [lock] = True
        Button4.Enabled = False
        If Trim(testnr.Text) = "" Or Trim(testtel.Text) = "" Then
            MessageBox.Show("内容与号码必须填写。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Try
                Dim sendstarttime, sendendtime As Date
                Dim sendhm As Integer
                sendstarttime = Now()
                SmsGateway.Sms_Send(Trim(testtel.Text), testnr.Text)
                sendendtime = Now()
                ' DateDiff counts whole second boundaries crossed. For example, a start at
                ' 10:00:00.9 and an end at 10:00:03.2 give 3, shown as 3000 ms with a suggested
                ' interval of 5000 ms.
                sendhm = DateDiff(DateInterval.Second, sendstarttime, sendendtime) * 1000
                MessageBox.Show("发送成功，耗时" & sendhm & "毫秒，建议发送间隔设置为" & sendhm + 2000 & "毫秒。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("发送失败，原因：" & ex.Message, "提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Button4.Enabled = True
        [lock] = False
    End Sub

    ''' <summary>
    ''' Each tick hands queued-message sending to a new background thread.
    ''' </summary>
    Private Sub sendbydb_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sendbydb.Tick
        Try
            Dim thread As New Thread(AddressOf systemmod.sendmessagebydb)
            thread.IsBackground = True
            thread.Start()
        Catch ex As Exception
            systemmod.log("错误", "缓存短信监测器sendbydb触发失败", ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Reconnects the modem. [lock] is held throughout so a test send cannot start while the port
    ''' is being released and probed again. rerunzt then updates the timers for the result.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Button5.Enabled = False
        [lock] = True
        If systemmod.smsonline = True Then
            SmsGateway.Sms_Disconnection()
        End If
        smsonline = systemmod.getsmsmodeport()
        rerunzt()
        [lock] = False
        Button5.Enabled = True
    End Sub

    ''' <summary>
    ''' Each tick starts a new background thread for receiving messages.
    ''' </summary>
    Private Sub forreceivesms_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles forreceivesms.Tick
        Try
            Dim thread As New Thread(AddressOf systemmod.receivesms)
            thread.IsBackground = True
            thread.Start()
        Catch ex As Exception
            systemmod.log("错误", "短信接收监测器forreceivesms触发失败", ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Clears smsonline when the window closes.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        systemmod.log("提示", "程序关闭", "")
        smsonline = False
    End Sub

    ''' <summary>
    ''' Minimizing hides the window, so only the tray icon remains.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Accepts a numeric port from 0 to 256 inclusive. "-1" and "257" are rejected, and a value
    ''' such as "3.6" passes IsNumeric and is stored as 4 by CInt.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If IsNumeric(sdsmsmodeport_TextBox.Text) Then
            If CInt(sdsmsmodeport_TextBox.Text) < 0 Or CInt(sdsmsmodeport_TextBox.Text) > 256 Then
                MessageBox.Show("短信猫端口必须在0-256之间。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Button6.Enabled = True
                Exit Sub
            End If
        Else
            MessageBox.Show("短信猫端口必须为整数。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Button6.Enabled = True
            Exit Sub
        End If
        Button6.Enabled = False
        ' Saves the port, reads it back into sdsmsmodeport, and then reuses Button5_Click to
        ' disconnect and probe the modem again with the new setting.
        AccountConfig.dbcmd_acc("update config set smsmodeport=" & CInt(sdsmsmodeport_TextBox.Text) & " where id=1")
        sdsmsmodeport = AccountConfig.dbcount_acc("select smsmodeport from config where id=1")
        Button5_Click(Me, New EventArgs)
        rerunzt()
        MessageBox.Show("短信猫配置保存成功。", "提醒", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Button6.Enabled = True
    End Sub
End Class
