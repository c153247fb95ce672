' Stand-in for System.Data.OleDb (OLE DB / Jet), which Mono does not implement. Compiled into the
' service only off Windows, it declares just the members the project calls and hands the SQL of the
' local database to SQLite through Mono.Data.Sqlite. The file named by "Data Source=" is built from
' local.sql beside it when it does not exist yet. Jet's #...# date literals (written in the current
' culture's form) become 'yyyy-MM-dd HH:mm:ss' text, the form in which the log stores its times.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Inner As SqliteConnection
        Private ReadOnly path As String

        Public Sub New(ByVal connectionString As String)
            path = Regex.Match(connectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Replace("\", "/")
            Inner = New SqliteConnection("Data Source=" & path)
        End Sub
        ''' <summary>
        ''' In this stub a missing database file is created and filled by running the local.sql
        ''' beside it, whereas the Jet OLE DB provider fails to open a file that does not exist.
        ''' </summary>
        Public Sub Open()
            Dim isnew As Boolean = Not IO.File.Exists(path)
            Inner.Open()
            If isnew Then
                Using cmd As New SqliteCommand(IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)), "local.sql")), Inner)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Sub
        Public Sub Close()
            Inner.Close()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Friend Class OleDbCommand
        Implements IDisposable
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Parameters As SqliteParameterCollection = New SqliteCommand().Parameters

        Public Sub New()
        End Sub
        Public Sub New(ByVal sql As String, ByVal con As OleDbConnection)
            CommandText = sql
            Connection = con
        End Sub
        Friend Function Build() As SqliteCommand
            Dim sql As String = Regex.Replace(CommandText, "#([^#]*)#", Function(m) "'" & Date.Parse(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'")
            Dim cmd As New SqliteCommand(sql, Connection.Inner)
            For Each p As SqliteParameter In Parameters
                cmd.Parameters.Add(New SqliteParameter With {.Value = p.Value})
            Next
            Return cmd
        End Function
        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Build().ExecuteReader())
        End Function
        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteScalar()
            End Using
        End Function
        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
        ''' <summary>
        ''' This Dispose does nothing, whereas OleDbCommand.Dispose releases the command; each Build
        ''' here makes its own SqliteCommand instead.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly inner As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            inner = reader
        End Sub
        Public Function Read() As Boolean
            Return inner.Read()
        End Function
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return inner(name)
            End Get
        End Property
        Public Sub Close()
            inner.Close()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            inner.Dispose()
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Implements IDisposable
        Private ReadOnly command As OleDbCommand

        Public Sub New(ByVal sql As String, ByVal con As OleDbConnection)
            command = New OleDbCommand(sql, con)
        End Sub
        Public Function Fill(ByVal table As DataTable) As Integer
            Using da As New SqliteDataAdapter(command.Build())
                Return da.Fill(table)
            End Using
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
