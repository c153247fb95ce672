Imports work_plan_service

<TestFixture>
Public Class ModelTests
    Inherits ServiceTest

    ''' <summary>
    ''' Inserting a1 a second time returns False, and load reads back what save wrote. kill then
    ''' removes the admin with its gogo_behavior rows, its memos and the plans on those memos,
    ''' leaving all four tables empty.
    ''' </summary>
    <Test>
    Public Sub AdminInsertOnceSaveLoadAndKillWithMemosAndPlans()
        Dim a As admin = NewAdmin("a1", "1001")
        Assert.That(a.insert(), [Is].False, "an account is inserted once")
        a.name = "改名"
        a.qz = 7
        a.save()
        Dim b As New admin
        b.load("a1")
        Assert.That({b.name, b.tel, b.mailaddress, CStr(b.qz)}, [Is].EqualTo({"改名", "1001", "a1@localhost", "7"}))
        SqlHelper.ExecuteCommand("insert into gogo_behavior(ac) values('a1')")
        Dim memo As New memorandum With {.bt = "标题", .nr = "内容", .edittime = Now, .admin = "a1"}
        memo.insert()
        Dim p As New smsplan With {.type = "备忘录", .tid = SqlHelper.dbcount("select max(id) from gogo_memorandum"), .zq = "每天", .sj = "08:00", .qy = True}
        p.insert()
        b.kill()
        Assert.That(Rows("gogo_admin") + Rows("gogo_behavior") + Rows("gogo_memorandum") + Rows("gogo_smsplan"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub MemorandumAndPlanRoundTripAndDelete()
        ' edittime must come back with the same date and time of day after the round trip.
        Dim memo As New memorandum With {.bt = "标题", .nr = "内容", .edittime = #12/1/2026 9:30:00 AM#, .admin = "a1"}
        memo.insert()
        Dim m As New memorandum
        m.load(SqlHelper.dbcount("select max(id) from gogo_memorandum"))
        Assert.That({m.bt, m.nr, m.admin}, [Is].EqualTo({"标题", "内容", "a1"}))
        Assert.That(m.edittime, [Is].EqualTo(#12/1/2026 9:30:00 AM#))
        m.nr = "改过"
        m.save()
        ' Saved disabled, then enabled by save, so the count of rows with qy<>0 becomes 1.
        Dim p As New smsplan With {.type = "备忘录", .tid = m.id, .zq = "每周", .rq = "周一", .sj = "08:00", .nr = "提醒", .qy = False}
        p.insert()
        Dim q As New smsplan
        q.load(SqlHelper.dbcount("select max(id) from gogo_smsplan"))
        Assert.That({q.type, q.tid, q.zq, q.rq, q.sj, q.nr, CStr(q.qy)}, [Is].EqualTo({"备忘录", CStr(m.id), "每周", "周一", "08:00", "提醒", "False"}))
        q.qy = True
        q.save()
        Assert.That(Rows("gogo_smsplan where qy<>0"), [Is].EqualTo(1))
        ' Delete removes only the plan. p is inserted again so that kill has a plan to remove
        ' along with its memo.
        q.Delete()
        Assert.That(Rows("gogo_smsplan"), [Is].EqualTo(0))
        p.insert()
        m.load(m.id)
        Assert.That(m.nr, [Is].EqualTo("改过"))
        m.kill()
        Assert.That(Rows("gogo_memorandum") + Rows("gogo_smsplan"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub TaskInsertNotifiesTheAssigneeAndSaveKeepsFlags()
        NewAdmin("boss", "1000")
        NewAdmin("a1", "1001")
        Dim t As New WorkPlanTask With {.Title = "写报告", .DueDate = #12/31/2026#, .Assigner = "boss", .Assignee = "a1", .NotifySms = True, .HideTitle = True, .RegisterTime = Now}
        t.insert()
        ' With HideTitle, the title is replaced by （标题隐藏）; the due date is written with year,
        ' month and day characters, and the assigner's name is added.
        Assert.That(SqlHelper.dbstring("select nr from renrelix_sms_send"), [Is].EqualTo("尊敬的姓名a1，您有新的工作计划（标题隐藏），时限2026年12月31日，安排人：姓名boss。"))
        Assert.That(Mails().Single(), Does.Contain("To: a1@localhost"))
        Dim l As New WorkPlanTask
        l.Load(SqlHelper.dbcount("select max(id) from renrelix_task"))
        ' Compared as strings, so the date uses the current culture's form on both sides.
        Assert.That({l.Title, l.Assignee, CStr(l.DueDate), CStr(l.NotifySms), CStr(l.HideTitle)}, [Is].EqualTo({"写报告", "a1", CStr(#12/31/2026#), "True", "True"}))
        l.NotifySms = False
        l.Status = 2
        ' Save writes NotifySms False and Status 2, and the reload keeps both.
        l.Save()
        l.Load(l.Id)
        Assert.That(l.NotifySms Or l.Status <> 2, [Is].False)
        Settings("message_kg=0,mail_kg=0")
        ' Inserting t again adds a second task row, since tasks have no once-only check. With both
        ' switches off, no SMS or mail joins the one of each already sent.
        t.insert()
        Assert.That(Rows("renrelix_sms_send") + Mails().Length, [Is].EqualTo(2), "with the switches off nothing more goes out")
        Assert.That(Rows("renrelix_task"), [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub ThreadedRemindAndSendLogTheirFailureAndTheServiceGoesOn()
        Dim t As New WorkPlanTask With {.Title = "线程", .DueDate = Today.AddHours(18), .Assigner = "a1", .Assignee = "a1", .NotifySms = True, .RegisterTime = Now}
        t.insert()
        t.Load(SqlHelper.dbcount("select max(id) from renrelix_task"))
        AvoidMinuteEdge()
        ' The plan is never inserted; id 5 is set only so its failure entry can be found in the
        ' log.
        Dim p As New smsplan With {.id = 5, .type = "工作计划", .tid = t.Id, .zq = "每天", .sj = Format(Now, "HH:mm"), .nr = "提醒", .qy = True}
        AccountConfig.dbcmd_acc("update config set dbhost='127.0.0.1,1' where id=1")
        Dim failures As Func(Of Integer) = Function() Logged("工作计划（编号" & t.Id & "）提醒失败") + Logged("短信计划（编号5）发送失败")
        ' Both calls return at once and work on another thread, so the test polls the log.
        t.Remind_Thread()
        p.send_Thread()
        ' Each thread waits out the connection timeout (15 s) before it fails.
        For i As Integer = 1 To 250
            If failures() = 2 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.That(failures(), [Is].EqualTo(2))
    End Sub
End Class
