Imports work_plan_service

''' <summary>
''' What every test starts from: the local database back to local.sql's row, empty log and remote
''' tables, the shipped system settings, the modem stand-in on port 3 with empty files, no mail.
''' </summary>
Public MustInherit Class ServiceTest
    ''' <summary>
    ''' Folder holding sms_sent.txt and sms_inbox.txt, taken from SMS_STUB_DIR.
    ''' </summary>
    Protected ReadOnly Dir As String = Environment.GetEnvironmentVariable("SMS_STUB_DIR")

    ''' <summary>
    ''' Runs before each test in every fixture that inherits this class. The modem search comes last
    ''' because it reads the SMS_STUB_PORT set above, and it fills smsonline, the port and the
    ''' model.
    ''' </summary>
    <SetUp>
    Public Sub Reset()
        AccountConfig.dbcmd_acc("delete from log")
        AccountConfig.dbcmd_acc("update config set dbhost='localhost',dbname='workplan',dbuser='sa',dbpwd='workplan',smsmodeport=0 where id=1")
        For Each table As String In {"renrelix_task", "renrelix_task_reminder", "gogo_admin", "gogo_behavior", "gogo_memorandum", "gogo_smsplan", "renrelix_sms_send", "renrelix_sms_receive"}
            SqlHelper.ExecuteCommand("delete from " & table)
        Next
        ' smsmode=0 keeps tests in queued mode, so sendmessage writes to renrelix_sms_send unless
        ' a test switches it. smssx=60 is the expiry the queue test relies on.
        Settings("webname='效能管理系统',message_kg=1,mail_kg=1,txsjh=8,txsjm=30,smsjg=5000,resmsjg=10000,smssx=60,smsmode=0,txsx=3,tasktxsx=3,bwltxsx=3")
        Environment.SetEnvironmentVariable("SMS_STUB_PORT", "3")
        IO.File.WriteAllText(IO.Path.Combine(Dir, "sms_sent.txt"), "")
        IO.File.WriteAllText(IO.Path.Combine(Dir, "sms_inbox.txt"), "")
        ' Each delivered mail is a file under the new folder of MAIL_DIR; deleting them lets
        ' Mails() see only this test's mail.
        For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(Environment.GetEnvironmentVariable("MAIL_DIR"), "new"))
            IO.File.Delete(f)
        Next
        systemmod.lock = False
        systemmod.sdsmsmodeport = 0
        systemmod.smsonline = systemmod.getsmsmodeport()
    End Sub

    ''' <summary>
    ''' assignments is pasted into the SQL, so text values carry their own quotes, as in
    ''' webname='x'.
    ''' </summary>
    Protected Shared Sub Settings(ByVal assignments As String)
        SqlHelper.ExecuteCommand("update renrelix_system_info set " & assignments & " where id=1")
    End Sub
    ''' <summary>
    ''' sql is everything after from, so a where clause can follow the table name, as in
    ''' Rows("renrelix_sms_send where tel='1002'").
    ''' </summary>
    Protected Shared Function Rows(ByVal sql As String) As Integer
        Return SqlHelper.dbcount("select count(*) from " & sql)
    End Function
    ''' <summary>
    ''' One line per message the modem sent, tel and text separated by a tab, which is the form the
    ''' assertions compare.
    ''' </summary>
    Protected Function Sent() As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(Dir, "sms_sent.txt"))
    End Function
    Protected Shared Function Mails() As String()
        Return IO.Directory.GetFiles(IO.Path.Combine(Environment.GetEnvironmentVariable("MAIL_DIR"), "new")).Select(Function(f) IO.File.ReadAllText(f)).ToArray()
    End Function
    ''' <summary>
    ''' A substring match on info1, so a fixed text counts every entry containing it, whatever phone
    ''' number or id follows.
    ''' </summary>
    Protected Shared Function Logged(ByVal info1 As String) As Integer
        Return AccountConfig.dbcount_acc("select count(*) from log where info1 like '%" & info1 & "%'")
    End Function
    ''' <summary>
    ''' Name and mail follow the account, so a1 yields 姓名a1 and a1@localhost, the values the tests'
    ''' message texts expect.
    ''' </summary>
    Protected Shared Function NewAdmin(ByVal ac As String, ByVal tel As String) As admin
        Dim a As New admin With {.ac = ac, .name = "姓名" & ac, .tel = tel, .mailaddress = ac & "@localhost"}
        a.insert()
        Return a
    End Function
    ''' <summary>Lets the window manager and the form's events run.</summary>
    Protected Shared Sub Pump()
        ' Twenty rounds of 50 ms give pending messages about a second.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub
    ''' <summary>Waits past the last seconds of a minute, for jobs that compare the minute.</summary>
    Protected Shared Sub AvoidMinuteEdge()
        ' At 56 s or later this waits into the next minute, leaving at least four seconds there,
        ' so a time written from Now still matches when the job reads the clock.
        While Now.Second > 55
            Threading.Thread.Sleep(500)
        End While
    End Sub
    ''' <summary>Runs click; the message box it opens is read and closed. Nothing when none opens.</summary>
    Protected Shared Function Dialog(ByVal click As Action) As String
        Dim text As String = Nothing
        ' A Windows Forms timer ticks on this thread, so it runs inside the message loop of the
        ' modal box that click opens, checking every 100 ms.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal Then
                                       ' The text is read by reflection from the modal form's
                                       ' private String fields, joined with |, so assertions use
                                       ' Contains.
                                       text = String.Join("|", f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f))))
                                       t.Stop()
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        click()
        t.Stop()
        ' Stays Nothing when no modal form opened, for example with a disabled button.
        Return text
    End Function
End Class
