Imports work_plan_service

<TestFixture>
Public Class JobTests
    Inherits ServiceTest

    ''' <summary>
    ''' Inserts a task assigned by and to a1 with SMS on, then reloads the highest id so the
    ''' returned object carries its new Id; zt sets the status.
    ''' </summary>
    Private Shared Function Task(ByVal title As String, ByVal due As Date, ByVal zt As Integer) As WorkPlanTask
        Dim t As New WorkPlanTask With {.Title = title, .DueDate = due, .Status = zt, .Assigner = "a1", .Assignee = "a1", .NotifySms = True, .RegisterTime = Now}
        t.insert()
        t.Load(SqlHelper.dbcount("select max(id) from renrelix_task"))
        Return t
    End Function
    Private Shared Function Queued() As String()
        ' One query per queued row, in id order, returning each message text.
        Return Enumerable.Range(0, Rows("renrelix_sms_send")).Select(Function(i) SqlHelper.dbstring("select nr from renrelix_sms_send order by id limit 1 offset " & i)).ToArray()
    End Function

    ''' <summary>
    ''' Four tasks with statuses 0, 1, 2 and 0. Reminders go only to the task due today and the one
    ''' due in two days; the finished and the overdue task yield no reminder row.
    ''' </summary>
    <Test>
    Public Sub DailyRemindersAtTheReminderTimeOnly()
        NewAdmin("a1", "1001")
        Task("今天", Today.AddHours(18), 0)
        Task("两天", Today.AddDays(2), 1)
        Task("已完成", Today.AddHours(18), 2)
        Task("过期", Today.AddDays(-1), 0)
        AvoidMinuteEdge()
        ' An hour ahead never matches: at 23 h, AddHours(1).Hour is 0, still not the current hour,
        ' so autotask returns before reading tasks.
        Settings("txsjh=" & Now.AddHours(1).Hour & ",txsjm=" & Now.Minute)
        systemmod.autotask()
        Assert.That(Rows("renrelix_task_reminder"), [Is].EqualTo(0))
        Settings("txsjh=" & Now.Hour & ",txsjm=" & Now.Minute)
        systemmod.autotask()
        Assert.That(Rows("renrelix_task_reminder where ac='a1'"), [Is].EqualTo(2))
        Assert.That(Queued(), [Is].EquivalentTo({"尊敬的姓名a1，您的工作计划（今天）今天到期，请抓紧时间进行办结。", _
            "尊敬的姓名a1，您的工作计划（两天）将于2天后（" & Today.AddDays(2).Month & "月" & Today.AddDays(2).Day & "号）到期，请抓紧时间办理。"}))
        ' The due-today reminder is queued at level 2, so it goes out ahead of level 0 messages.
        Assert.That(Rows("renrelix_sms_send where level=2 and tel='1001'"), [Is].EqualTo(1))
        ' With mail_kg on, the two reminders also send two mails.
        Assert.That(Mails().Length, [Is].EqualTo(2))
        Assert.That(Logged("每日工作计划提醒完成"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub PlansSendOnTheirPeriodWindowAndSwitch()
        NewAdmin("a1", "1001")
        NewAdmin("a2", "1002")
        Dim t As WorkPlanTask = Task("计划", Today.AddDays(5), 0)
        Dim memo As New memorandum With {.bt = "备忘", .nr = "内容", .edittime = Now, .admin = "a2"}
        memo.insert()
        Dim memoid As Integer = SqlHelper.dbcount("select max(id) from gogo_memorandum")
        Dim old As New memorandum With {.bt = "旧", .nr = "旧", .edittime = Now.AddDays(-10), .admin = "a2"}
        old.insert()
        Dim otherday As Date = Today.AddDays(1)
        ' Fields are type, target id, period, date text, message text and enabled; the message
        ' text names the case. memoid+1 is the memo edited ten days ago, which yields nothing. The
        ' other-day plans use tomorrow's date, weekday or day number, which differ from today's
        ' even at a month end (day 1).
        Dim plans(,) As Object = {{"工作计划", t.Id, "每天", "", "每天", True}, {"备忘录", memoid, "定日", systemmod.c_date(Today), "定日", True}, _
            {"备忘录", memoid, "定日", systemmod.c_date(otherday), "别日", True}, {"备忘录", memoid, "每周", "周" & systemmod.week_xingqi(Today), "每周", True}, _
            {"备忘录", memoid, "每周", "周" & systemmod.week_xingqi(otherday), "别周", True}, {"备忘录", memoid, "每月", Today.Day & "号", "每月", True}, _
            {"备忘录", memoid, "每月", otherday.Day & "号", "别月", True}, {"备忘录", memoid, "每天", "", "停用", False}, _
            {"备忘录", memoid + 1, "每天", "", "过期", True}}
        AvoidMinuteEdge()
        For i As Integer = 0 To plans.GetUpperBound(0)
            Dim p As New smsplan With {.type = plans(i, 0), .tid = plans(i, 1), .zq = plans(i, 2), .rq = plans(i, 3), .sj = Format(Now, "HH:mm"), .nr = plans(i, 4), .qy = plans(i, 5)}
            p.insert()
        Next
        ' Set to the previous minute, so it must not send.
        Dim late As New smsplan With {.type = "备忘录", .tid = memoid, .zq = "每天", .sj = Format(Now.AddMinutes(-1), "HH:mm"), .nr = "时间未到", .qy = True}
        late.insert()
        systemmod.autosmsplan()
        Assert.That(Queued(), [Is].EquivalentTo({"每天", "定日", "每周", "每月"}))
        ' The three memo plans reach a2 by 1002. The task plan goes to a1 and writes a reminder
        ' row with the plan text as info.
        Assert.That(Rows("renrelix_sms_send where tel='1002'"), [Is].EqualTo(3))
        Assert.That(Rows("renrelix_task_reminder where info='每天' and ac='a1' and tid=" & t.Id), [Is].EqualTo(1))
        ' Each of the four plans that fire also sends a mail.
        Assert.That(Mails().Length, [Is].EqualTo(4))
    End Sub

    <Test>
    Public Sub QueueSendsHigherLevelFirstOnePerTickAndDropsExpired()
        systemmod.sendmessage("1001", "普通", "系统", 0)
        systemmod.sendmessage("1002", "今天到期", "系统", 2)
        ' Inserted directly with level 5 and a time 61 minutes back, past smssx=60.
        SqlHelper.ExecuteCommand("insert into renrelix_sms_send(tel,nr,sender,level,addtime) values('1003','过期','系统',5,@t)", SqlHelper.sqlparam("@t", Now.AddMinutes(-61)))
        Assert.That(Sent(), [Is].Empty, "queued mode sends nothing at once")
        ' The first call picks level 5, finds it expired, deletes it and sends nothing.
        systemmod.sendmessagebydb()
        Assert.That(Sent(), [Is].Empty)
        Assert.That(Logged("缓存短信已过期"), [Is].EqualTo(1))
        ' With [lock] set, the call returns at once and the queue is left as it was.
        systemmod.lock = True
        systemmod.sendmessagebydb()
        systemmod.lock = False
        Assert.That(Sent(), [Is].Empty, "nothing goes while the modem is in use")
        ' Then level 2 goes before level 0, one message per call, and each sent row is deleted.
        systemmod.sendmessagebydb()
        Assert.That(Sent(), [Is].EqualTo({"1002" & vbTab & "今天到期"}))
        systemmod.sendmessagebydb()
        Assert.That(Sent(), [Is].EqualTo({"1002" & vbTab & "今天到期", "1001" & vbTab & "普通"}))
        Assert.That(Rows("renrelix_sms_send"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub InstantModeAndSwitches()
        Settings("smsmode=1")
        systemmod.sendmessage("1001", "即时", "系统", 0)
        Assert.That(Sent(), [Is].EqualTo({"1001" & vbTab & "即时"}))
        Assert.That(Rows("renrelix_sms_send"), [Is].EqualTo(0))
        Dim file As String = IO.Path.Combine(Dir, "附件.txt")
        IO.File.WriteAllText(file, "x")
        systemmod.sendmail("a@localhost", "主题", "正文", file)
        ' The Chinese file name of the attachment appears UTF-8 encoded in the attachment's
        ' header.
        Assert.That(Mails().Single(), Does.Contain("attachment; filename=""=?utf-8?B?6ZmE5Lu2LnR4dA==?=""").IgnoreCase)
        ' With both switches off neither call sends, so the totals stay at the one SMS and one
        ' mail from above.
        Settings("message_kg=0,mail_kg=0")
        systemmod.sendmessage("1001", "关闭", "系统", 0)
        systemmod.sendmail("a@localhost", "关闭", "关闭", "")
        Assert.That(Sent().Length + Mails().Length, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub IncomingMessagesAreStoredDeletedFromModemAndLogged()
        ' Two lines in sequence|tel|time|content form; the first content holds a '|' that must
        ' survive.
        IO.File.WriteAllText(IO.Path.Combine(Dir, "sms_inbox.txt"), "1|13900000001|2026-12-01 10:00:00|收到|了" & vbLf & "2|13900000002|2026-12-01 10:05:00|第二条" & vbLf)
        systemmod.receivesms()
        Assert.That(Rows("renrelix_sms_receive where tel='13900000001' and nr='收到|了'"), [Is].EqualTo(1))
        Assert.That(Rows("renrelix_sms_receive where tel='13900000002' and nr='第二条'"), [Is].EqualTo(1))
        ' Each stored message is deleted from the modem, leaving the inbox file empty.
        Assert.That(IO.File.ReadAllText(IO.Path.Combine(Dir, "sms_inbox.txt")).Trim(), [Is].Empty)
        Assert.That(Logged("收到短信"), [Is].EqualTo(2))
    End Sub
End Class
