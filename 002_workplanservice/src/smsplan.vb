''' <summary>
''' Holds one row of gogo_smsplan, a reminder tied through type and tid to a work plan task or a
''' memorandum, and delivers it. load, insert, save and Delete move the fields to and from that row.
''' send decides whether to deliver now: it requires qy, a True result from checknow for sj_, an age
''' window for the linked record, and a match of zq_ and rq_ against today, and only then calls
''' compulsory_send. compulsory_send finds the account from the linked record and sends it an SMS
''' and a mail; send_Thread runs send on a background thread.
''' </summary>
Public Class smsplan
    Private id_ As Integer
    Private type_ As String
    Private tid_ As String
    Private zq_ As String
    Private rq_ As String
    Private sj_ As String
    Private nr_ As String
    Private qy_ As Boolean
    Public Property id() As Integer
        Get
            Return id_
        End Get
        Set(ByVal value As Integer)
            id_ = value
        End Set
    End Property
    Public Property type() As String
        Get
            Return type_
        End Get
        Set(ByVal value As String)
            type_ = value
        End Set
    End Property
    Public Property tid() As String
        Get
            Return tid_
        End Get
        Set(ByVal value As String)
            tid_ = value
        End Set
    End Property
    Public Property zq() As String
        Get
            Return zq_
        End Get
        Set(ByVal value As String)
            zq_ = value
        End Set
    End Property
    Public Property rq() As String
        Get
            Return rq_
        End Get
        Set(ByVal value As String)
            rq_ = value
        End Set
    End Property
    Public Property sj() As String
        Get
            Return sj_
        End Get
        Set(ByVal value As String)
            sj_ = value
        End Set
    End Property
    Public Property nr() As String
        Get
            Return nr_
        End Get
        Set(ByVal value As String)
            nr_ = value
        End Set
    End Property
    Public Property qy() As Boolean
        Get
            Return qy_
        End Get
        Set(ByVal value As Boolean)
            qy_ = value
        End Set
    End Property
    Sub insert()
        Dim sqlstring As String
        ' qy_ is written as a literal number: CInt(True) is -1 and CInt(False) is 0, and a bit
        ' column stores any nonzero value as 1.
        sqlstring = "insert into gogo_smsplan(type,tid,zq,rq,sj,nr,qy) values(@type,@tid,@zq,@rq,@sj,@nr," & CInt(qy_) & ")"
        ExecuteCommand(sqlstring, sqlparam("@type", type_), sqlparam("@tid", tid_), sqlparam("@zq", zq_), sqlparam("@rq", rq_), sqlparam("@sj", sj_), sqlparam("@nr", nr_))
    End Sub
    Sub Delete()
        ExecuteCommand("delete from gogo_smsplan where id=" & id_)
    End Sub
    Sub load(ByVal dbid As String)
        Dim sqlcon As New SqlClient.SqlConnection(dblink)
        sqlcon.Open()
        Dim sqlstr As String = "select * from gogo_smsplan where id=@id"
        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = sqlstr
        sqlcmd.Connection = sqlcon
        sqlcmd.Parameters.Add(sqlparam("@id", dbid))
        Dim sdr As SqlClient.SqlDataReader
        sdr = sqlcmd.ExecuteReader()
        Try
            ' As in memorandum.load, an unmatched id makes the first field access throw.
            sdr.Read()
            '-----------------------主要信息-------------
            id_ = sdr("id")
            type_ = sdr("type")
            tid_ = sdr("tid")
            zq_ = sdr("zq")
            rq_ = sdr("rq")
            sj_ = sdr("sj")
            nr_ = sdr("nr")
            qy_ = sdr("qy")
            '-----------------------结束-------------------
        Finally
            sdr.Close()
            sqlcon.Close()
            sqlcmd.Dispose()
            sdr.Dispose()
            sqlcon.Dispose()
        End Try
    End Sub
    Sub save()
        Dim sqlstring As String = "update gogo_smsplan set type=@type,tid=@tid,zq=@zq,rq=@rq,sj=@sj,nr=@nr,qy=" & CInt(qy_) & " where id=" & id_
        ExecuteCommand(sqlstring, sqlparam("@type", type_), sqlparam("@tid", tid_), sqlparam("@zq", zq_), sqlparam("@rq", rq_), sqlparam("@sj", sj_), sqlparam("@nr", nr_))
    End Sub
    '强制发送
    Sub compulsory_send()
        ' For a type other than the two cases below, ac stays empty, and sending goes on only if
        ' gogo_admin has an account whose ac is empty.
        Dim ac As String = ""
        Select Case type_  '判断短信发给谁
            Case "工作计划"
                Dim task_ As New WorkPlanTask
                task_.Load(tid_)
                ac = task_.Assignee  '只提醒负责人
                '插入短信提醒
                Dim sqlstring As String = "insert into renrelix_task_reminder(tid,info,remindtime,ac) values(" & task_.Id & ",@info,'" & Now & "',@ac)"
                ' The time is Now turned into text by the current culture, and this reminder row
                ' is written before the account check below, so it is kept even when no message
                ' goes out.
                ExecuteCommand(sqlstring, sqlparam("@info", nr_), sqlparam("@ac", task_.Assignee))
                task_ = Nothing
            Case "备忘录"
                Dim memorandum_ As New memorandum
                memorandum_.load(tid_)
                ac = memorandum_.admin  '只提醒经办人
                memorandum_ = Nothing
        End Select
        ' Nothing is sent unless ac names an account in gogo_admin, which supplies tel and
        ' mailaddress.
        If dbcount("select count(*) from gogo_admin where ac=@ac", sqlparam("@ac", ac)) = 0 Then Exit Sub
        Dim adm As New admin
        adm.load(ac)
        sendmessage(adm.tel, nr_, "系统", 0)
        sendmail(adm.mailaddress, type_ & "提醒", nr_, "")
        adm = Nothing
    End Sub
    Sub send()
        '判断是否停用
        If qy = False Then Exit Sub
        '判断是时间是否到了
        If checknow(sj_) = False Then Exit Sub
        ' today is read once, so every check below compares against the same moment.
        Dim today As DateTime = Now
        '判断是否在提前期限内
        Select Case type_
            ' DateDiff counts day boundaries from djsj to today: a task registered 3 days ago with
            ' tasktxsx() at 2 gives 3 > 2, so nothing is sent. Types other than these two skip the
            ' window.
            Case "工作计划"
                '如果是工作计划，根据计划登记的日期来确定
                If DateDiff(DateInterval.Day, CDate(dbstring("select djsj from renrelix_task where id=@id", sqlparam("@id", tid_))), today) > tasktxsx() Then Exit Sub  '超过了提前时间，不发送
            Case "备忘录"
                '如果是备忘录，根据备忘录最后修改时间来确定
                If DateDiff(DateInterval.Day, CDate(dbstring("select edittime from gogo_memorandum where id=@id", sqlparam("@id", tid_))), today) > bwltxsx() Then Exit Sub
        End Select
        '判断周期类型
        Select Case zq_
            ' A zq_ value other than these four sends nothing. For 定日, c_date(today) must equal
            ' the stored rq_ text exactly.
            Case "定日"
                If systemmod.c_date(today) = rq_ Then
                    compulsory_send()
                End If
            Case "每天"
                compulsory_send()
            ' rq_ loses its 周, so '周三' becomes '三', which must equal week_xingqi(today).
            Case "每周"
                '去掉周后日期转换
                If week_xingqi(today) = Replace(rq_, "周", "") Then
                    compulsory_send()
                End If
            Case "每月"
                Dim day_ As Integer
                ' CInt throws if rq_ is not a number once 号 is removed.
                day_ = CInt(Replace(rq_, "号", ""))
                ' Example: rq_ '31号' gives day_ 31; in a February of 29 days, on day 29 days
                ' equals today.Day and 31 > 29, so the reminder goes out on the last day of the
                ' month.
                Dim days As Integer = DateTime.DaysInMonth(today.Year, today.Month) '获得总天数;
                If today.Day = day_ Then    '如果提醒时间的日期够了
                    compulsory_send()
                ElseIf days = today.Day And day_ > days Then '如果本月总天数等于今天，而且判断的天数大于总天数,如2月30号与2月29号
                    compulsory_send()
                End If
        End Select
    End Sub
    Sub send_Thread()
        ' On a background thread the caller returns at once, and the thread does not keep the
        ' process alive at exit. An exception thrown in send is logged, as autosmsplan does, so
        ' that it does not end the process.
        Dim newthread As New System.Threading.Thread(Sub()
                                                         Try
                                                             send()
                                                         Catch ex As Exception
                                                             log("错误", "短信计划（编号" & id_ & "）发送失败", ex.Message())
                                                         End Try
                                                     End Sub)
        ' Each call starts a new thread without waiting for it, so two calls on one object can run
        ' send at the same time over the same fields.
        newthread.IsBackground = True
        newthread.Start()
    End Sub
End Class
