Imports System.Data.OleDb

''' <summary>
''' The service's shared state and jobs: the log, the system settings of renrelix_system_info
''' (row id=1), the SMS modem, the SMS queue, the daily reminders, the SMS plans and the mail.
''' </summary>
Public Module systemmod
    ''' <summary>
    ''' Stored as an integer in renrelix_system_info.smsmode and read through smsmode(). With 0,
    ''' sendmessage only queues rows in renrelix_sms_send for sendmessagebydb; with 1, sendmessage
    ''' sends through the modem at once.
    ''' </summary>
    Public Enum smsmodemode
        sendbydb = 0 '数据库缓存模式
        sendbyrt = 1 '即时发送模式
    End Enum

    '短信猫正在被使用
    Public [lock] As Boolean
    '短信猫在线
    Public smsonline As Boolean
    '保存的短信猫端口,0为自动搜索
    Public sdsmsmodeport As Integer
    ''' <summary>
    ''' Port and model found by the last getsmsmodeport call. Each search resets them to 0 and empty
    ''' first, so a failed search leaves them that way.
    ''' </summary>
    Private modemport As Integer
    Private modemtype As String = ""

    '写日志
    Public Sub log(ByVal type As String, ByVal info1 As String, ByVal info2 As String)
        ' Any failure is swallowed, so a missing or locked config.mdb never breaks the job that
        ' logs; the entry is simply lost.
        Try
            ' OleDb binds ? placeholders by position and ignores the parameter names, so the four
            ' AddWithValue calls must stay in column order.
            Using con As New OleDbConnection(dblink_acc), cmd As New OleDbCommand("insert into log(type,otime,info1,info2) values(?,?,?,?)", con)
                cmd.Parameters.AddWithValue("@type", type)
                ' The time is stored as yyyy-MM-dd HH:mm:ss text, which sorts in time order.
                cmd.Parameters.AddWithValue("@otime", Format(Now, "yyyy-MM-dd HH:mm:ss"))
                cmd.Parameters.AddWithValue("@info1", If(info1, ""))
                cmd.Parameters.AddWithValue("@info2", If(info2, ""))
                con.Open()
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Function c_date(ByVal d As Date) As String
        Return Format(d, "yyyy-MM-dd")
    End Function
    Public Function c_date_c(ByVal d As Date) As String
        Return Format(d, "yyyy年MM月dd日 HH时mm分")
    End Function
    '星期几,一到日
    Public Function week_xingqi(ByVal d As Date) As String
        ' DayOfWeek is 0 for Sunday, so the string is indexed Sunday first: a Wednesday (3) gives
        ' 三 and a Sunday (0) gives 日.
        Return "日一二三四五六".Substring(d.DayOfWeek, 1)
    End Function
    '计划的时间(时:分)是否就是现在
    Public Function checknow(ByVal sj As String) As Boolean
        ' sj is a time of day such as 08:05. The result is true for the whole minute 08:05:00 to
        ' 08:05:59 of any day, and CDate throws on text that is no date or time.
        Dim t As Date = CDate(sj)
        Return t.Hour = Now.Hour And t.Minute = Now.Minute
    End Function

    '---------------------系统设置---------------------
    Private Function sysinfo(ByVal column As String) As String
        ' column is pasted into the SQL, so it must be a column name. Each getter below runs its
        ' own query, so a changed setting is seen on the next call.
        Return dbstring("select " & column & " from renrelix_system_info where id=1")
    End Function
    Public Function kernel() As String
        Return sysinfo("kernel")
    End Function
    Public Function webname() As String
        Return sysinfo("webname")
    End Function
    ''' <summary>
    ''' message_kg and mail_kg are the switches that sendmessage and sendmail test; CBool turns the
    ''' stored text, such as 1 or 0, into True or False.
    ''' </summary>
    Public Function message_kg() As Boolean
        Return CBool(sysinfo("message_kg"))
    End Function
    Public Function mail_kg() As Boolean
        Return CBool(sysinfo("mail_kg"))
    End Function
    ''' <summary>
    ''' txsjh and txsjm are the hour and minute of the daily reminder, which autotask compares with
    ''' the clock.
    ''' </summary>
    Public Function txsjh() As Integer
        Return CInt(sysinfo("txsjh"))
    End Function
    Public Function txsjm() As Integer
        Return CInt(sysinfo("txsjm"))
    End Function
    ''' <summary>
    ''' The form tests show smsjg and resmsjg as the intervals, in milliseconds, of the send and
    ''' receive timers.
    ''' </summary>
    Public Function smsjg() As Integer
        Return CInt(sysinfo("smsjg"))
    End Function
    Public Function resmsjg() As Integer
        Return CInt(sysinfo("resmsjg"))
    End Function
    ''' <summary>
    ''' Age in minutes after which sendmessagebydb drops a queued message unsent.
    ''' </summary>
    Public Function smssx() As Integer
        Return CInt(sysinfo("smssx"))
    End Function
    ''' <summary>
    ''' The integer converts to the enum unchecked; sendmessage treats any value other than 0 like
    ''' instant mode.
    ''' </summary>
    Public Function smsmode() As smsmodemode
        Return CInt(sysinfo("smsmode"))
    End Function
    Public Function txsx() As Integer
        Return CInt(sysinfo("txsx"))
    End Function
    Public Function tasktxsx() As Integer
        Return CInt(sysinfo("tasktxsx"))
    End Function
    Public Function bwltxsx() As Integer
        Return CInt(sysinfo("bwltxsx"))
    End Function
    Public Function getadminname(ByVal ac As String) As String
        Return dbstring("select name from gogo_admin where ac=@ac", sqlparam("@ac", ac))
    End Function
    ''' <summary>
    ''' Queries the remote database through SqlClient with dblink()'s connection string. The adapter
    ''' opens and closes the connection itself, and the table is empty when no row matches.
    ''' </summary>
    Private Function dbtable(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlClient.SqlDataAdapter(sql, dblink())
            da.Fill(dt)
        End Using
        Return dt
    End Function

    '---------------------短信猫---------------------
    '连接短信猫,端口为0时在1-256中搜索
    Public Function getsmsmodeport() As Boolean
        modemport = 0
        modemtype = ""
        ' With sdsmsmodeport 0, ports 1 to 256 are tried in order and the first that connects
        ' wins. With a saved port such as 7, both bounds are 7, so only that port is tried.
        For port As Integer = If(sdsmsmodeport = 0, 1, sdsmsmodeport) To If(sdsmsmodeport = 0, 256, sdsmsmodeport)
            ' The model is read from a 64-character buffer; only the text before the first NUL is
            ' kept, then trimmed. A return of 1 at 9600 baud counts as connected.
            Dim mobiletype As String = Space(64)
            If Sms_Connection("", port, 9600, mobiletype, Space(64)) = 1 Then
                modemport = port
                modemtype = Trim(mobiletype.Split(Chr(0))(0))
                Return True
            End If
        Next
        Return False
    End Function
    Public Function smsmodeport() As Integer
        Return modemport
    End Function
    Public Function smsmodemtype() As String
        Return modemtype
    End Function

    '发短信:关闭时不发,缓存模式写入队列,即时模式直接用短信猫发送
    Public Sub sendmessage(ByVal tel As String, ByVal text As String, ByVal sender As String, ByVal level As Integer)
        ' Switched off, the message is dropped without a log entry.
        If message_kg() = False Then Exit Sub
        If smsmode() = smsmodemode.sendbydb Then
            ' Queued mode only stores the row; sendmessagebydb sends it later, higher level first.
            ExecuteCommand("insert into renrelix_sms_send(tel,nr,sender,level,addtime) values(@tel,@nr,@sender,@level,@addtime)", _
                sqlparam("@tel", tel), sqlparam("@nr", text), sqlparam("@sender", sender), sqlparam("@level", level), sqlparam("@addtime", Now))
        Else
            ' [lock] is the module-wide busy flag for the modem, shared with sendmessagebydb and
            ' receivesms. Here the caller waits in 100 ms steps until it clears, whereas those two
            ' return at once.
            While [lock]
                Threading.Thread.Sleep(100)
            End While
            [lock] = True
            Try
                ' A return of 2 from Sms_Send counts as sent; any other value is logged as a
                ' failure.
                If Sms_Send(tel, text) = 2 Then
                    log("提示", "短信发送成功（" & tel & "）", text)
                Else
                    log("错误", "短信发送失败（" & tel & "）", text)
                End If
            Finally
                ' Cleared in Finally so an exception from Sms_Send cannot leave the modem marked
                ' busy; the exception still reaches the caller.
                [lock] = False
            End Try
        End If
    End Sub
    '每次发送一条缓存短信,级别高的先发,过期的删除
    Public Sub sendmessagebydb()
        ' A call that finds the modem busy sends nothing, and the row waits for a later call.
        If [lock] Then Exit Sub
        [lock] = True
        Try
            ' One row per call: the highest level first, and the lowest id among equal levels.
            ' With levels 5, 2 and 0 queued, three calls take 5, 2, then 0.
            Dim dt As DataTable = dbtable("select top 1 id,tel,nr,addtime from renrelix_sms_send order by level desc,id")
            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                ' The age test comes before any send. With smssx 60, a row added 61 minutes ago is
                ' deleted unsent and logged.
                If DateDiff(DateInterval.Minute, CDate(row("addtime")), Now) > smssx() Then
                    ExecuteCommand("delete from renrelix_sms_send where id=@id", sqlparam("@id", row("id")))
                    log("错误", "缓存短信已过期，不再发送（" & row("tel") & "）", row("nr"))
                ElseIf Sms_Send(row("tel"), row("nr")) = 2 Then
                    ExecuteCommand("delete from renrelix_sms_send where id=@id", sqlparam("@id", row("id")))
                    log("提示", "缓存短信发送成功（" & row("tel") & "）", row("nr"))
                Else
                    ' A failed send keeps the row. Since it stays first in the order, it is
                    ' retried on each call until it is sent or expires, and the rows behind it
                    ' wait.
                    log("错误", "缓存短信发送失败（" & row("tel") & "）", row("nr"))
                End If
            End If
        Catch ex As Exception
            log("错误", "发送缓存短信时发生错误，涉及函数（过程）sendmessagebydb", ex.Message())
        Finally
            [lock] = False
        End Try
    End Sub
    '读取短信猫收到的短信,存入数据库后从短信猫删除
    Public Sub receivesms()
        If [lock] Then Exit Sub
        [lock] = True
        Try
            ' 8192-character buffer for the modem to fill. The text before the first NUL is split
            ' on LF into one line per message.
            Dim text As String = Space(8192)
            If Sms_Receive("0", text) = 1 Then
                For Each line As String In Trim(text.Split(Chr(0))(0)).Split(vbLf)
                    '序号|号码|时间|内容
                    Dim sms() As String = line.Split(New Char() {"|"c}, 4)
                    ' Lines with fewer fields, such as the empty piece after a trailing LF, are
                    ' skipped.
                    If sms.Length = 4 Then
                        ' The row is stored before the modem copy is deleted. If the insert
                        ' throws, the message stays on the modem, the loop ends in the Catch, and
                        ' a later call reads it again.
                        ExecuteCommand("insert into renrelix_sms_receive(tel,nr,receivetime) values(@tel,@nr,@receivetime)", _
                            sqlparam("@tel", sms(1)), sqlparam("@nr", sms(3)), sqlparam("@receivetime", sms(2)))
                        Sms_Delete(sms(0))
                        log("提示", "收到短信（" & sms(1) & "）", sms(3))
                    End If
                Next
            End If
        Catch ex As Exception
            log("错误", "接收短信时发生错误，涉及函数（过程）receivesms", ex.Message())
        Finally
            [lock] = False
        End Try
    End Sub

    '---------------------自动任务---------------------
    '每日提醒时间到时,提醒所有未完成的工作计划
    Public Sub autotask()
        Try
            ' Does work only in the minute matching txsjh:txsjm, however often it is called; with
            ' 8 and 30, that is 8:30:00 to 8:30:59.
            If Now.Hour <> txsjh() Or Now.Minute <> txsjm() Then Exit Sub
            ' zt<2 takes statuses 0 and 1 and leaves out finished tasks (2). Each task has its own
            ' Try, so a failing reminder is logged with its id and the rest continue.
            For Each row As DataRow In dbtable("select id from renrelix_task where zt<2").Rows
                Try
                    Dim task As New WorkPlanTask
                    task.Load(row("id"))
                    task.Remind()
                Catch ex As Exception
                    log("错误", "工作计划（编号" & row("id") & "）提醒失败", ex.Message())
                End Try
            Next
            ' Logged after the loop even when some tasks failed.
            log("提示", "每日工作计划提醒完成", "")
        Catch ex As Exception
            log("错误", "工作计划提醒时发生错误，涉及函数（过程）autotask", ex.Message())
        End Try
    End Sub
    '每分钟检查启用的短信计划
    Public Sub autosmsplan()
        Try
            ' qy<>0 selects enabled plans, and smsplan.send is called for each. As in autotask,
            ' each plan's failure is logged with its id and the loop goes on.
            For Each row As DataRow In dbtable("select id from gogo_smsplan where qy<>0").Rows
                Try
                    Dim plan As New smsplan
                    plan.load(row("id"))
                    plan.send()
                Catch ex As Exception
                    log("错误", "短信计划（编号" & row("id") & "）发送失败", ex.Message())
                End Try
            Next
        Catch ex As Exception
            log("错误", "短信计划检查时发生错误，涉及函数（过程）autosmsplan", ex.Message())
        End Try
    End Sub

    '发邮件:关闭或没有地址时不发,第四个参数为附件文件名
    Public Sub sendmail(ByVal address As String, ByVal subject As String, ByVal body As String, ByVal attachment As String)
        Try
            ' VB's Trim turns Nothing into an empty string, so a null address is skipped too;
            ' nothing is logged for a skipped mail.
            If mail_kg() = False Or Trim(address) = "" Then Exit Sub
            ' SMTP settings come from the same row as the other system settings; if that row is
            ' missing, Rows(0) throws and the failure is logged below.
            Dim server As DataRow = dbtable("select smtphost,smtpport,smtpuser,smtppwd,smtpfrom from renrelix_system_info where id=1").Rows(0)
            ' Disposing the message also disposes its attachments, which releases the attached
            ' file.
            Using mail As New Net.Mail.MailMessage(CStr(server("smtpfrom")), address, subject, body)
                mail.SubjectEncoding = Text.Encoding.UTF8
                mail.BodyEncoding = Text.Encoding.UTF8
                ' In VB, Nothing compares equal to "", so it also means no attachment; a path to a
                ' missing file throws and is logged as a failure.
                If attachment <> "" Then mail.Attachments.Add(New Net.Mail.Attachment(attachment))
                Dim smtp As New Net.Mail.SmtpClient(CStr(server("smtphost")), CInt(server("smtpport")))
                smtp.Credentials = New Net.NetworkCredential(CStr(server("smtpuser")), CStr(server("smtppwd")))
                smtp.Send(mail)
            End Using
            log("提示", "邮件发送成功（" & address & "）", subject)
        Catch ex As Exception
            ' Every failure, such as a wrong SMTP setting, is logged with the address and the
            ' exception message and is not rethrown.
            log("错误", "邮件发送失败（" & address & "）", ex.Message())
        End Try
    End Sub
End Module
