''' <summary>
''' One row of the renrelix_task table. Each private field maps to the column of the same name
''' without the trailing underscore.
''' </summary>
Public Class WorkPlanTask
    '序号
    Private id_ As Integer
    '层id
    Private classid_ As Integer
    '部门id
    Private dpmid_ As Integer
    '状态
    Private zt_ As Integer
    '标题
    Private bt_ As String
    '完成时限
    Private wcsx_ As Date
    '完成时间
    Private wcsj_ As Date
    '安排人
    Private apr_ As String
    '责任人
    Private zrr_ As String
    '奖励分值
    Private jlfz_ As Integer
    '自评得分
    Private zzdf_ As Integer
    '详情
    Private xq_ As String
    '来源
    Private ly_ As String
    '开展情况
    Private kzqk_ As String
    '领导意见
    Private ldyj_ As String
    '登记时间
    Private djsj_ As Date
    '登记人
    Private zjr_ As String
    '短信提醒
    Private sms_ As Boolean
    '标题隐藏
    Private nobt_ As Boolean

    '序号
    Public Property Id() As Integer
        Get
            ' Every property below reads or writes its field directly with no checks, so insert
            ' and Save write values to the database exactly as they were set.
            Return id_
        End Get
        Set(ByVal value As Integer)
            id_ = value
        End Set
    End Property
    '层id
    Public Property classid() As Integer
        Get
            Return classid_
        End Get
        Set(ByVal value As Integer)
            classid_ = value
        End Set
    End Property
    '部门id
    Public Property dpmid() As Integer
        Get
            Return dpmid_
        End Get
        Set(ByVal value As Integer)
            dpmid_ = value
        End Set
    End Property
    '状态
    Public Property Status() As Integer
        Get
            ' A Status of 2 or more stops the new-task notice in insert and makes Remind return at
            ' once, so lower values are the only ones that produce messages.
            Return zt_
        End Get
        Set(ByVal value As Integer)
            zt_ = value
        End Set
    End Property
    '标题
    Public Property Title() As String
        Get
            Return bt_
        End Get
        Set(ByVal value As String)
            bt_ = value
        End Set
    End Property
    '完成时限
    Public Property DueDate() As Date
        Get
            Return wcsx_
        End Get
        Set(ByVal value As Date)
            wcsx_ = value
        End Set
    End Property
    '完成时间
    Public Property FinishDate() As Date
        Get
            Return wcsj_
        End Get
        Set(ByVal value As Date)
            wcsj_ = value
        End Set
    End Property

    '安排人
    Public Property Assigner() As String
        Get
            Return apr_
        End Get
        Set(ByVal value As String)
            apr_ = value
        End Set
    End Property

    '责任人
    Public Property Assignee() As String
        Get
            Return zrr_
        End Get
        Set(ByVal value As String)
            zrr_ = value
        End Set
    End Property
    '奖励分值
    Public Property RewardScore() As Integer
        Get
            Return jlfz_
        End Get
        Set(ByVal value As Integer)
            jlfz_ = value
        End Set
    End Property
    '自评得分
    Public Property SelfScore() As Integer
        Get
            Return zzdf_
        End Get
        Set(ByVal value As Integer)
            zzdf_ = value
        End Set
    End Property
    '详情
    Public Property Detail() As String
        Get
            Return xq_
        End Get
        Set(ByVal value As String)
            xq_ = value
        End Set
    End Property
    '来源
    Public Property Source() As String
        Get
            Return ly_
        End Get
        Set(ByVal value As String)
            ly_ = value
        End Set
    End Property
    '开展情况
    Public Property ProgressNote() As String
        Get
            Return kzqk_
        End Get
        Set(ByVal value As String)
            kzqk_ = value
        End Set
    End Property
    '领导意见
    Public Property LeaderOpinion() As String
        Get
            Return ldyj_
        End Get
        Set(ByVal value As String)
            ldyj_ = value
        End Set
    End Property
    '登记时间
    Public Property RegisterTime() As Date
        Get
            Return djsj_
        End Get
        Set(ByVal value As Date)
            djsj_ = value
        End Set
    End Property
    '登记人
    Public Property Recorder() As String
        Get
            Return zjr_
        End Get
        Set(ByVal value As String)
            zjr_ = value
        End Set
    End Property
    '短信提醒
    Public Property NotifySms() As Boolean
        Get
            Return sms_
        End Get
        Set(ByVal value As Boolean)
            sms_ = value
        End Set
    End Property
    '标题隐藏
    Public Property HideTitle() As Boolean
        Get
            ' When True, insert shows a fixed placeholder instead of the title in its messages,
            ' and Remind shows the task number instead.
            Return nobt_
        End Get
        Set(ByVal value As Boolean)
            nobt_ = value
        End Set
    End Property

    '插入数据库
    Public Sub insert()
        Dim sql As String

        ' Text fields have single quotes doubled before they are embedded. Dates are joined in
        ' using their default string form, booleans as CInt (-1 or 0) as smsplan writes its flag.
        ' The id column is left out, and id_ is not updated after the insert.
        sql = "insert into renrelix_task(classid,dpmid,zt,bt,wcsx,wcsj,apr,zrr,jlfz,zzdf,xq,ly,kzqk,ldyj,djsj,zjr,sms,nobt) values(" _
& classid_ _
& "," & dpmid_ _
& "," & zt_ _
& ",'" & Replace(bt_, "'", "''") _
& "','" & wcsx_ _
& "','" & wcsj_ _
& "','" & Replace(apr_, "'", "''") _
& "','" & Replace(zrr_, "'", "''") _
& "'," & jlfz_ _
& "," & zzdf_ _
& ",'" & Replace(xq_, "'", "''") _
& "','" & Replace(ly_, "'", "''") _
& "','" & Replace(kzqk_, "'", "''") _
& "','" & Replace(ldyj_, "'", "''") _
& "','" & djsj_ _
& "','" & Replace(zjr_, "'", "''") _
& "'," & CInt(sms_) _
& "," & CInt(nobt_) _
& ")"

        ' The row is written first, and the notices below are built only after this call returns.
        ExecuteCommand(sql)

        ' A notice goes out only for a task with Status below 2, whose assigner differs from its
        ' assignee, and whose NotifySms flag is set. For example, Status 1 with apr "a", zrr "b"
        ' and sms True sends a notice, but apr and zrr both "a" sends nothing.
        If zt_ < 2 And Assigner <> Assignee And sms_ = True Then
            Dim adm As New admin, t As String
            ' The assignee value that was compared above is also the key used to load the
            ' recipient's record, and that record supplies the phone, name and mail address.
            adm.load(zrr_)

            ' t is the title as it appears in the text; it is swapped for the placeholder when
            ' nobt_ is set.
            t = bt_
            If nobt_ = True Then
                t = "标题隐藏"
            End If

            ' The deadline is cut to the first 11 characters of c_date_c's text, and the same
            ' sentence is sent by message and by mail. This call passes 0 as its last argument,
            ' while Remind's same-day reminder passes 2.
            sendmessage(adm.tel, "尊敬的" & adm.name & "，您有新的工作计划（" & t & "），时限" & Left(c_date_c(wcsx_), 11) & "，安排人：" & getadminname(Assigner) & "。", "系统", 0)
            sendmail(adm.mailaddress, "新工作任务通知", "尊敬的" & adm.name & "，您有新的工作计划（" & t & "），时限" & Left(c_date_c(wcsx_), 11) & "，安排人：" & getadminname(Assigner) & "。", "")
            adm = Nothing
        End If
    End Sub

    '根据序号查找
    Public Sub Load(ByVal dbid As String)
        ' Load opens and closes its own connection and passes the id as a parameter, whereas
        ' insert and Save build their SQL as text.
        Dim conn As New SqlClient.SqlConnection(dblink())
        conn.Open()

        Dim sql_str As String = "select * from renrelix_task where id=@id"
        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = sql_str
        sqlcmd.Parameters.AddWithValue("@id", dbid)
        sqlcmd.Connection = conn
        Dim rd As SqlClient.SqlDataReader = sqlcmd.ExecuteReader()
        Try
            ' The result of Read is not checked. If no row matches, the first column access
            ' throws, the Finally block still closes everything, and every field keeps its
            ' previous value.
            rd.Read()

            ' Each column is converted implicitly to its field's type. A NULL in any column throws
            ' at that line, and the fields assigned before it have already been overwritten.
            id_ = rd("id")
            classid_ = rd("classid")
            dpmid_ = rd("dpmid")
            zt_ = rd("zt")
            bt_ = rd("bt")
            wcsx_ = rd("wcsx")
            wcsj_ = rd("wcsj")
            apr_ = rd("apr")
            zrr_ = rd("zrr")
            jlfz_ = rd("jlfz")
            zzdf_ = rd("zzdf")
            xq_ = rd("xq")
            ly_ = rd("ly")
            kzqk_ = rd("kzqk")
            ldyj_ = rd("ldyj")
            djsj_ = rd("djsj")
            zjr_ = rd("zjr")
            sms_ = rd("sms")
            nobt_ = rd("nobt")
        Finally
            rd.Close()
            conn.Close()
            sqlcmd.Dispose()
            rd.Dispose()
            conn.Dispose()
        End Try
    End Sub

    '保存
    Public Sub Save()
        Dim sql As String

        ' Every column is rewritten for the row whose id equals id_, so id_ must first be set by
        ' Load or through Id. A fresh object, whose id_ is 0, targets id=0.
        sql = "update renrelix_task set classid=" & classid_ _
& ",dpmid=" & dpmid_ _
& ",zt=" & zt_ _
& ",bt='" & Replace(bt_, "'", "''") _
& "',wcsx='" & wcsx_ _
& "',wcsj='" & wcsj_ _
& "',apr='" & Replace(apr_, "'", "''") _
& "',zrr='" & Replace(zrr_, "'", "''") _
& "',jlfz=" & jlfz_ _
& ",zzdf=" & zzdf_ _
& ",xq='" & Replace(xq_, "'", "''") _
& "',ly='" & Replace(ly_, "'", "''") _
& "',kzqk='" & Replace(kzqk_, "'", "''") _
& "',ldyj='" & Replace(ldyj_, "'", "''") _
& "',djsj='" & djsj_ _
& "',zjr='" & Replace(zjr_, "'", "''") _
& "',sms=" & CInt(sms_) _
& ",nobt=" & CInt(nobt_) _
& " where id=" & id_

        ExecuteCommand(sql)
    End Sub

    '到期提醒
    Public Sub Remind()
        ' Closed tasks, those with Status 2 or more, get no reminder row and no message.
        If zt_ >= 2 Then
            Exit Sub
        Else
            ' dd counts calendar-day boundaries from today to the due date's date part, so a due
            ' time of day does not matter. For example, if today is the 10th and the due date is
            ' the 13th at 23:00, dd is 3. Overdue tasks give a negative dd and fall through both
            ' branches.
            Dim dd As Integer = DateDiff(DateInterval.Day, Today, wcsx_.Date)
            ' A hidden title is replaced by the task number, so id 42 appears as "编号42".
            Dim bt As String = bt_
            If nobt_ = True Then
                bt = "编号" & id_
            End If

            ' Each call on the due day inserts a new reminder row, because nothing checks for an
            ' earlier one; calling Remind twice that day records two rows.
            If dd = 0 Then
                Dim adm As New admin
                adm.load(zrr_)
                ' The reminder row stores Now in its default string form and the assignee's ac
                ' with its quotes doubled. The row is written whether or not NotifySms is set.
                ExecuteCommand("insert into renrelix_task_reminder(tid,info,remindtime,ac) values(" & id_ & ",'工作计划今天到期，请抓紧时间进行办结。','" & Now & "','" & Replace(adm.ac, "'", "''") & "')")
                If sms_ = True Then
                    sendmessage(adm.tel, "尊敬的" & adm.name & "，您的工作计划（" & bt & "）今天到期，请抓紧时间进行办结。", "系统", 2)
                    sendmail(adm.mailaddress, "工作计划当天到期提醒", "尊敬的" & adm.name & "，您的工作计划（" & bt & "）今天到期，请抓紧时间进行办结。", "")
                End If
                adm = Nothing
            ElseIf dd > 0 And dd <= txsx() Then
                Dim adm As New admin
                adm.load(zrr_)
                ExecuteCommand("insert into renrelix_task_reminder(tid,info,remindtime,ac) values(" & id_ & ",'工作计划" & dd & "天后到期，请抓紧时间进行办结。','" & Now & "','" & Replace(adm.ac, "'", "''") & "')")
                If sms_ = True Then
                    ' DueDate reads the same wcsx_ field that dd was computed from, so the day
                    ' count and the month and day shown in the text agree.
                    sendmessage(adm.tel, "尊敬的" & adm.name & "，您的工作计划（" & bt & "）将于" & dd & "天后（" & DueDate.Month & "月" & DueDate.Day & "号）到期，请抓紧时间办理。", "系统", 0)
                    sendmail(adm.mailaddress, "工作计划" & dd & "天后到期提醒", "尊敬的" & adm.name & "，您的工作计划（" & bt & "）将于" & dd & "天后（" & DueDate.Month & "月" & DueDate.Day & "号）到期，请抓紧时间办理。", "")
                End If
                adm = Nothing
            End If
        End If
    End Sub

    '用线程执行的提醒
    Public Sub Remind_Thread()
        ' Returns at once without waiting for Remind to finish. As a background thread, it is cut
        ' off if the process exits first. An exception thrown in Remind is logged, as autotask
        ' does, so that it does not end the process.
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   Remind()
                                               Catch ex As Exception
                                                   log("错误", "工作计划（编号" & id_ & "）提醒失败", ex.Message())
                                               End Try
                                           End Sub)
        thread.IsBackground = True
        thread.Start()
    End Sub

End Class
