''' <summary>
''' A log viewer form that builds a query on the log table from the type, time-range and two text
''' filters, binds the result to the grid and tints rows with the error type pink. Every filter
''' change, button press and timer tick calls redata, so the grid always reflects the current
''' filters. The delete buttons remove either the rows shown or the whole table, then reload.
''' </summary>
Public Class Form1

    Public Sub formatshow()
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' Only sets pink and never resets a colour, so correct tinting depends on the grid
            ' holding freshly bound rows.
            If row.Cells("type").Value = "错误" Then
                row.DefaultCellStyle.BackColor = Color.Pink
            End If
        Next
    End Sub

    Public Sub redata()
        Try
            Dim sqlstr As String = "select * from log where 1=1"
            If fortype.Text <> "所有" Then
                ' Single quotes are doubled so typed text cannot end the string literal early.
                sqlstr += " and type='" + fortype.Text.Replace("'", "''") + "'"
            End If
            ' The picker values are joined into the text between # delimiters, so they are read as
            ' date literals.
            sqlstr += " and otime>=#" & t1.Value & "#"
            sqlstr += " and otime<=#" & t2.Value & "#"
            If forinfo1.Text <> "" Then
                sqlstr += " and info1 like '%" + forinfo1.Text.Replace("'", "''") + "%'"
            End If
            If forinfo2.Text <> "" Then
                sqlstr += " and info2 like '%" + forinfo2.Text.Replace("'", "''") + "%'"
            End If
            sqlstr += " order by id desc"
            gridview_databind(DataGridView1, sqlstr)
            Me.Text = "程序日志查看器"
            formatshow()
            ' Clears the selection the grid gives the first row after binding.
            For Each row As DataGridViewRow In DataGridView1.SelectedRows
                row.Selected = False
            Next
        Catch ex As Exception
            ' The title tells that the rows shown are not this query's, until a query succeeds.
            Me.Text = "程序日志查看器（日志读取失败：" & ex.Message & "）"
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setting the item raises SelectedIndexChanged, and each picker assignment raises
        ' ValueChanged, so loading runs redata several times.
        fortype.SelectedItem = fortype.Items(0)
        t1.Value = Now.AddDays(-1)
        ' Joining 23:59:59 to today's date makes the range end at the last second of today.
        t2.Value = c_date(Now) + " 23:59:59"
        redata()
    End Sub

    Private Sub fortype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles fortype.SelectedIndexChanged
        redata()
    End Sub

    Private Sub t1_ValueChanged(sender As Object, e As EventArgs) Handles t1.ValueChanged
        redata()
    End Sub

    Private Sub t2_ValueChanged(sender As Object, e As EventArgs) Handles t2.ValueChanged
        redata()
    End Sub

    Private Sub forinfo1_TextChanged(sender As Object, e As EventArgs) Handles forinfo1.TextChanged
        redata()
    End Sub

    Private Sub forinfo2_TextChanged(sender As Object, e As EventArgs) Handles forinfo2.TextChanged
        redata()
    End Sub

    ''' <summary>
    ''' Deletes only the rows currently shown, one command per row, using the id from the first
    ''' column.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            dbcmd_acc("delete from log where id=" & row.Cells.Item(0).Value)
        Next
        redata()
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        redata()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        redata()
    End Sub

    Private Sub autor_CheckedChanged(sender As Object, e As EventArgs) Handles autor.CheckedChanged
        ' While auto-refresh runs, Button1 and Button3 are disabled, but Button2 stays enabled.
        If autor.Checked Then
            Button1.Enabled = False
            Button3.Enabled = False
            Timer1.Enabled = True
        Else
            Button1.Enabled = True
            Button3.Enabled = True
            Timer1.Enabled = False
        End If
    End Sub

    Private Sub DataGridView1_Sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted
        formatshow()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
        MessageBox.Show(dbstring_acc("select top 1 otime from log"))
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Ignores the filters and empties the whole table.
        dbcmd_acc("delete from log")
        redata()
    End Sub

End Class
