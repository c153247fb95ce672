' Builds a SQL Server connection string from settings kept in an Access database, and runs single
' SQL Server statements through it. dblink reads host, database, user and password from row id=1
' of the Access config table each time it is called. Each ExecuteCommand, dbcount and dbstring
' overload calls dblink anew, opens its own SQL Server connection, runs one statement and disposes
' the command and connection in Finally. The ParamArray overloads first attach parameters, usually
' built with sqlparam.
Imports System.Data.OleDb '控制data oledb数据连接


Module SqlHelper
    '返回数据库连接头
    Function dblink() As String
        Dim sqlcon As New OleDbConnection(dblink_acc) 'access数据库连接
        sqlcon.Open()
        Dim sqlcmd As New OleDbCommand
        sqlcmd.CommandText = "select * from config where id=1"
        sqlcmd.Connection = sqlcon
        Dim sdr As OleDbDataReader
        Dim dbhost, dbname, dbpwd, dbuser As String
        sdr = sqlcmd.ExecuteReader()
        Try
            ' If several rows match, the last one read wins; if none match, the four strings stay
            ' Nothing and concatenate as empty text.
            While sdr.Read()
                ' A DBNull setting cannot convert to String and throws here.
                dbhost = sdr("dbhost")
                dbname = sdr("dbname")
                dbuser = sdr("dbuser")
                dbpwd = sdr("dbpwd")
            End While
        Finally
            sdr.Close()
            sqlcon.Close()
            sqlcmd.Dispose()
            sdr.Dispose()
            sqlcon.Dispose()
        End Try
        '.net sql server连接池,连接设置,Max Pool Size=512,Min Pool Size=5
        '  http://msdn.microsoft.com/zh-cn/library/8xx3tyca.aspx
        Return "data source=" & dbhost & ";initial catalog=" & dbname & ";user id=" & dbuser & ";password=" & dbpwd & ";Max Pool Size=512;Min Pool Size=5"
    End Function
    '执行数据库语句
    Sub ExecuteCommand(ByVal cmdsqlstr As String)
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(cmdsqlstr, sqlcon)
        Try
            cmd.ExecuteNonQuery()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Sub
    '执行带参数的数据库语句
    Sub ExecuteCommand(ByVal cmdsqlstr As String, ByVal ParamArray parameters() As SqlClient.SqlParameter)
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(cmdsqlstr, sqlcon)
        Try
            cmd.Parameters.AddRange(parameters)
            cmd.ExecuteNonQuery()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Sub
    Function dbcount(ByVal sql As String) As Integer
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(sql, sqlcon)
        Try
            ' The scalar is converted to Integer before Finally disposes the command: an empty
            ' result set gives Nothing, which becomes 0, and a DBNull scalar throws
            ' InvalidCastException.
            Return cmd.ExecuteScalar()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Function
    Function dbcount(ByVal sql As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As Integer
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(sql, sqlcon)
        Try
            cmd.Parameters.AddRange(parameters)
            Return cmd.ExecuteScalar()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Function
    Function dbstring(ByVal sql As String) As String
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(sql, sqlcon)
        Try
            ' An empty result set returns Nothing; a DBNull scalar throws InvalidCastException
            ' when converted to String.
            Return cmd.ExecuteScalar()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Function
    Function dbstring(ByVal sql As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As String
        Dim sqlcon As New SqlClient.SqlConnection(SqlHelper.dblink)
        sqlcon.Open()
        Dim cmd As New SqlClient.SqlCommand(sql, sqlcon)
        Try
            cmd.Parameters.AddRange(parameters)
            Return cmd.ExecuteScalar()
        Finally
            cmd.Dispose()
            sqlcon.Close()
            sqlcon.Dispose()
        End Try
    End Function
    '生成字符串参数,空值按空字符串处理
    Function sqlparam(ByVal name As String, ByVal value As String) As SqlClient.SqlParameter
        ' Nothing becomes '', so the column receives an empty string rather than NULL.
        Return New SqlClient.SqlParameter(name, If(value, ""))
    End Function

End Module
