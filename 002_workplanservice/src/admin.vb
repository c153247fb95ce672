Public Class admin ''管理员类
    Public Property ac As String ''账户
    Public Property pwd As String ''密码
    Public Property jurisdictions As String ''权限
    Public Property name As String ''姓名
    Public Property tel As String ''电话号码
    Public Property mailaddress As String ''商务邮箱
    Public Property about As String ''备注
    Public Property dpmid As Integer ''部门ID
    Public Property qz As Integer ''权重
    Public Property zw As String ''职位

    Public Property task_zs As Integer ''已布置任务数
    Public Property task_wcs As Integer ''已完成任务数
    Public Property task_wcl As Single ''任务完成率
    Public Property task_aswcs As Integer ''按时完成任务数
    Public Property task_aswcl As Single ''按时完成任务率
    Public Property task_kfcs As Integer ''扣分次数
    Public Property task_kf As Integer ''扣分数值
    Public Property task_jfcs As Integer ''加分次数
    Public Property task_jf As Integer ''加分数值
    Public Property task_zf As Integer ''合计分值

    Public Property coop_sls As Integer ''受理任务数
    Public Property coop_bjs As Integer ''被结任务数
    Public Property coop_bjl As Single ''被结率

    Public Property beha_kfcs As Integer ''扣分次数
    Public Property beha_kf As Integer ''扣分分值
    Public Property beha_jfcs As Integer ''加分次数
    Public Property beha_jf As Integer ''加分分值
    Public Property beha_zf As Integer ''合计分值

    Public Property OverallScore As Integer ''执行总得分

    '''''''''''下面是函数'''''''''
    Private Function RunSql(ByVal sql As String, ByVal scalar As Boolean, ByVal ParamArray args() As Object) As Object
        ' The connection and command are disposed by the Using blocks when the call ends, even if
        ' the statement throws.
        Using cn As New SqlClient.SqlConnection(dblink())
            cn.Open()
            Using cm As New SqlClient.SqlCommand(sql, cn)
                For i As Integer = 0 To args.Length - 1
                    ' Parameter names come from argument positions, so the third argument binds to
                    ' @p2; the argument order must match the placeholders in the SQL text.
                    cm.Parameters.AddWithValue("@p" & i, args(i))
                Next
                ' In scalar mode the first column of the first row is returned; otherwise the
                ' statement runs and Nothing is returned.
                If scalar Then Return cm.ExecuteScalar()
                cm.ExecuteNonQuery()
                Return Nothing
            End Using
        End Using
    End Function
    Public Function insert() As Boolean '新建管理员
        ' A count above zero means the account name is already taken, so False is returned and no
        ' row is inserted.
        Dim count As Integer = CInt(RunSql("select count(*) from gogo_admin where ac=@p0", True, If(ac, "")))
        If count > 0 Then Return False

        Dim sql As String = "insert into gogo_admin(ac,pwd,jurisdictions,name,tel,mailaddress,about,dpmid,qz,zw) values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9) "
        ' If(x, "") turns any Nothing string into an empty string before it is bound.
        RunSql(sql, False, If(ac, ""), If(pwd, ""), If(jurisdictions, ""), If(name, ""), If(tel, ""), _
            If(mailaddress, ""), If(about, ""), dpmid, qz, If(zw, ""))
        Return True
    End Function
    Public Sub save() '保存
        Dim sql As String = "update gogo_admin set pwd=@p0" _
            & ",jurisdictions=@p1" _
            & ",name=@p2" _
            & ",tel=@p3" _
            & ",mailaddress=@p4" _
            & ",about=@p5" _
            & ",dpmid=@p6" _
            & ",qz=@p7" _
            & ",zw=@p8" _
            & " where ac=@p9"
        ' ac is passed last to fill @p9 in the where clause; save never changes the account name
        ' itself.
        RunSql(sql, False, If(pwd, ""), If(jurisdictions, ""), If(name, ""), If(tel, ""), If(mailaddress, ""), _
            If(about, ""), dpmid, qz, If(zw, ""), If(ac, ""))

    End Sub
    Public Sub kill() '删除
        RunSql("delete from gogo_behavior where ac=@p0", False, If(ac, ""))
        ' These rows are removed before gogo_memorandum because the subquery reads memorandum ids
        ' that the next statement deletes.
        RunSql("delete from gogo_smsplan where type='备忘录' and tid in(select id from gogo_memorandum where admin=@p0)", False, If(ac, ""))
        RunSql("delete from gogo_memorandum where admin=@p0", False, If(ac, ""))
        RunSql("delete from gogo_admin where ac=@p0", False, If(ac, ""))
    End Sub
    Public Sub load(ByVal dbac As String) '载入
        Dim cn As New SqlClient.SqlConnection(dblink())
        cn.Open()
        Dim sql As String = "select * from gogo_admin where ac=@ac"
        Dim rd As SqlClient.SqlDataReader
        Dim sqlcm As New SqlClient.SqlCommand
        sqlcm.CommandText = sql
        sqlcm.Connection = cn
        sqlcm.Parameters.AddWithValue("@ac", If(dbac, ""))
        rd = sqlcm.ExecuteReader
        Try
            ' Only the first matching row is read, and each column is converted with CStr or CInt
            ' into the matching property.
            rd.Read()
            ac = CStr(rd("ac"))
            pwd = CStr(rd("pwd"))
            jurisdictions = CStr(rd("jurisdictions"))
            name = CStr(rd("name"))
            tel = CStr(rd("tel"))
            mailaddress = CStr(rd("mailaddress"))
            about = CStr(rd("about"))
            dpmid = CInt(rd("dpmid"))
            qz = CInt(rd("qz"))
            zw = CStr(rd("zw"))
        Finally
            ' The Finally block closes the reader before the connection and runs even if a
            ' conversion throws.
            rd.Close()
            cn.Close()
            sqlcm.Dispose()
            rd.Dispose()
            cn.Dispose()
        End Try
    End Sub
End Class
