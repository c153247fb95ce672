Imports System.Data.OleDb

''' <summary>
''' The local Access database in the program's folder: table config (row id=1, the remote database
''' settings and the modem port) and table log. The log viewer uses these helpers too.
''' </summary>
Public Module AccountConfig
    'access数据库连接字符串
    Public Function dblink_acc() As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\config.mdb"
    End Function
    Public Function dbstring_acc(ByVal sql As String) As String
        Using con As New OleDbConnection(dblink_acc), cmd As New OleDbCommand(sql, con)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function
    Public Function dbcount_acc(ByVal sql As String) As Integer
        Return CInt(dbstring_acc(sql))
    End Function
    Public Sub dbcmd_acc(ByVal sql As String)
        Using con As New OleDbConnection(dblink_acc), cmd As New OleDbCommand(sql, con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    '把查询结果绑定到表格,表格的列按DataPropertyName取值
    Public Sub gridview_databind(ByVal grid As DataGridView, ByVal sql As String)
        Dim dt As New DataTable
        Using con As New OleDbConnection(dblink_acc), da As New OleDbDataAdapter(sql, con)
            con.Open()
            da.Fill(dt)
        End Using
        grid.AutoGenerateColumns = False
        grid.DataSource = dt
    End Sub
End Module
