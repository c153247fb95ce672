Imports work_plan_service
Imports Viewer = work_plan_service_logview.Form1

''' <summary>
''' WinForms controls need a single-threaded apartment, so every test runs on an STA thread.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ViewerTests
    Inherits ServiceTest
    Private form As Viewer

    <SetUp>
    Public Sub Open()
        systemmod.log("提示", "甲 启动", "")
        systemmod.log("错误", "乙 连接失败", "超时")
        systemmod.log("提示", "丙 关闭", "")
        ' Back-dates only the 丙 row so that it falls outside the default range, which starts a day
        ' ago, while the 甲 and 乙 rows stay inside it.
        AccountConfig.dbcmd_acc("update log set otime='2000-01-01 08:00:00' where info1 like '丙%'")
        form = New Viewer
        form.Show()
        ' Pumps pending messages so the form finishes loading and fills the grid before any
        ' assertion reads it.
        Application.DoEvents()
    End Sub
    <TearDown>
    Public Sub CloseForm()
        form.Dispose()
    End Sub

    Private Function Shown() As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("info1").Value)).ToArray()
    End Function
    ''' <summary>
    ''' Error rows are marked by a pink row background; this collects the info1 text of those rows.
    ''' </summary>
    Private Function Pink() As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.DefaultCellStyle.BackColor = Color.Pink).Select(Function(r) CStr(r.Cells("info1").Value)).ToArray()
    End Function

    <Test>
    Public Sub ListsNewestFirstWithErrorsPinkAlsoAfterSorting()
        ' Moving the start to 2000-01-01 brings the back-dated row into view; the assertions right
        ' after expect the grid to reload on this change.
        form.t1.Value = #1/1/2000#
        Assert.That(Shown(), [Is].EqualTo({"丙 关闭", "乙 连接失败", "甲 启动"}))
        Assert.That(Pink(), [Is].EqualTo({"乙 连接失败"}))
        ' Sorting by id must keep the pink marking on the error row.
        form.DataGridView1.Sort(form.id, ComponentModel.ListSortDirection.Ascending)
        Assert.That(Shown(), [Is].EqualTo({"甲 启动", "乙 连接失败", "丙 关闭"}))
        Assert.That(Pink(), [Is].EqualTo({"乙 连接失败"}))
    End Sub

    <Test>
    Public Sub FiltersAloneAndTogether()
        Assert.That(Shown(), [Is].EqualTo({"乙 连接失败", "甲 启动"}), "the default range starts a day ago")
        form.t1.Value = #1/1/2000#
        ' An end of 09:00 on that day keeps only the 08:00 row.
        form.t2.Value = #1/1/2000 9:00:00 AM#
        Assert.That(Shown(), [Is].EqualTo({"丙 关闭"}))
        ' An end one hour ahead brings the fresh rows back into range, so the type filter 错误 alone
        ' leaves 乙.
        form.t2.Value = Now.AddHours(1)
        form.fortype.SelectedItem = "错误"
        Assert.That(Shown(), [Is].EqualTo({"乙 连接失败"}))
        form.fortype.SelectedItem = "提示"
        form.forinfo1.Text = "甲"
        Assert.That(Shown(), [Is].EqualTo({"甲 启动"}))
        form.fortype.SelectedItem = "所有"
        form.forinfo1.Text = ""
        form.forinfo2.Text = "超时"
        Assert.That(Shown(), [Is].EqualTo({"乙 连接失败"}))
    End Sub

    <Test>
    Public Sub RefreshAndAutoRefreshLocksButtons()
        ' A row logged after the form opened stays hidden until a refresh.
        systemmod.log("提示", "丁 新行", "")
        Assert.That(Shown(), [Is].Not.Contains("丁 新行"))
        form.Button3.PerformClick()
        Assert.That(Shown()(0), [Is].EqualTo("丁 新行"))
        ' Auto-refresh starts a 5000 ms timer and disables Button1 and Button3 until it is
        ' unchecked.
        form.autor.Checked = True
        Assert.That(form.Timer1.Enabled And form.Timer1.Interval = 5000)
        Assert.That(form.Button1.Enabled Or form.Button3.Enabled, [Is].False)
        form.autor.Checked = False
        Assert.That(form.Button1.Enabled And form.Button3.Enabled And Not form.Timer1.Enabled)
    End Sub

    <Test>
    Public Sub DeleteShownRowsThenAll()
        form.t1.Value = #1/1/2000#
        form.fortype.SelectedItem = "提示"
        ' With type 提示 from 2000 on, the shown rows are 丙 and 甲, so deleting the shown rows leaves
        ' only 乙.
        form.Button1.PerformClick()
        Assert.That(AccountConfig.dbcount_acc("select count(*) from log"), [Is].EqualTo(1))
        Assert.That(AccountConfig.dbstring_acc("select info1 from log"), [Is].EqualTo("乙 连接失败"))
        form.Button2.PerformClick()
        Assert.That(AccountConfig.dbcount_acc("select count(*) from log"), [Is].EqualTo(0))
        Assert.That(form.DataGridView1.Rows.Count, [Is].EqualTo(0))
    End Sub
End Class
