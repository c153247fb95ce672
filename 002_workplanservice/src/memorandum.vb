''' <summary>
''' Holds one row of gogo_memorandum in memory and moves it to and from the database. load fills
''' every field from the row whose id matches. insert adds a new row from the current fields without
''' reading back its id. save rewrites bt, nr and edittime of row id_ but leaves admin unchanged.
''' kill first removes the gogo_smsplan rows of type 备忘录 whose tid is id_, then the memorandum row
''' itself.
''' </summary>
Public Class memorandum
    Private id_ As Integer
    Private bt_ As String
    Private nr_ As String
    Private edittime_ As String
    Private admin_ As String
    Public Property id() As Integer
        Get
            Return id_
        End Get
        Set(ByVal value As Integer)
            id_ = value
        End Set
    End Property
    Public Property bt() As String
        Get
            Return bt_
        End Get
        Set(ByVal value As String)
            bt_ = value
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
    ''' <summary>
    ''' The backing field is text: the setter stores the date formatted by the current culture, and
    ''' the getter parses that text back with the same culture.
    ''' </summary>
    Public Property edittime() As DateTime
        '解决String类型的时间格式问题
        Get
            Return edittime_
        End Get
        Set(ByVal value As DateTime)
            edittime_ = value
        End Set
    End Property
    Public Property admin() As String
        Get
            Return admin_
        End Get
        Set(ByVal value As String)
            admin_ = value
        End Set
    End Property
    Sub insert()
        Dim sqlstring As String = "insert into gogo_memorandum(bt,nr,edittime,admin) values(@bt,@nr,@edittime,@admin) "
        ExecuteCommand(sqlstring, sqlparam("@bt", bt_), sqlparam("@nr", nr_), sqlparam("@edittime", edittime_), sqlparam("@admin", admin_))
    End Sub
    Sub load(ByVal dbid As String)
        Dim sqlcon As New SqlClient.SqlConnection(dblink)
        sqlcon.Open()
        Dim sqlstr As String = "select * from gogo_memorandum where id=@id"
        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = sqlstr
        sqlcmd.Connection = sqlcon
        sqlcmd.Parameters.Add(sqlparam("@id", dbid))
        Dim sdr As SqlClient.SqlDataReader
        sdr = sqlcmd.ExecuteReader()
        Try
            ' The result of Read is not checked, so when no row matches, the first field access
            ' throws and no field changes.
            sdr.Read()
            '-----------------------主要信息-------------
            id_ = sdr("id")
            bt_ = sdr("bt")
            nr_ = sdr("nr")
            edittime_ = sdr("edittime")
            admin_ = sdr("admin")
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
        Dim sqlstring As String = "update gogo_memorandum set bt=@bt,nr=@nr,edittime=@edittime where id=" & id_
        ExecuteCommand(sqlstring, sqlparam("@bt", bt_), sqlparam("@nr", nr_), sqlparam("@edittime", edittime_))
    End Sub
    Sub kill()
        ' Each delete runs on its own connection without a transaction; if the second one fails,
        ' the plans are already gone.
        ExecuteCommand("delete from gogo_smsplan where type='备忘录' and tid=" & id_)
        ExecuteCommand("delete from gogo_memorandum where id=" & id_)
    End Sub
End Class
