<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.type = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.otime = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.info1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.info2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.autor = New System.Windows.Forms.CheckBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.forinfo2 = New System.Windows.Forms.TextBox
        Me.forinfo1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.t2 = New System.Windows.Forms.DateTimePicker
        Me.t1 = New System.Windows.Forms.DateTimePicker
        Me.fortype = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.type, Me.otime, Me.info1, Me.info2})
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(985, 496)
        Me.DataGridView1.TabIndex = 1
        '
        'id
        '
        Me.id.DataPropertyName = "id"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.id.DefaultCellStyle = DataGridViewCellStyle5
        Me.id.FillWeight = 243.6548!
        Me.id.HeaderText = "编号"
        Me.id.Name = "id"
        Me.id.ReadOnly = True
        Me.id.Width = 55
        '
        'type
        '
        Me.type.DataPropertyName = "type"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.type.DefaultCellStyle = DataGridViewCellStyle6
        Me.type.FillWeight = 64.0863!
        Me.type.HeaderText = "日志类型"
        Me.type.Name = "type"
        Me.type.ReadOnly = True
        Me.type.Width = 80
        '
        'otime
        '
        Me.otime.DataPropertyName = "otime"
        DataGridViewCellStyle7.Format = "G"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.otime.DefaultCellStyle = DataGridViewCellStyle7
        Me.otime.FillWeight = 64.0863!
        Me.otime.HeaderText = "时间"
        Me.otime.Name = "otime"
        Me.otime.ReadOnly = True
        Me.otime.Width = 120
        '
        'info1
        '
        Me.info1.DataPropertyName = "info1"
        Me.info1.FillWeight = 64.0863!
        Me.info1.HeaderText = "描述信息"
        Me.info1.Name = "info1"
        Me.info1.ReadOnly = True
        Me.info1.Width = 354
        '
        'info2
        '
        Me.info2.DataPropertyName = "info2"
        Me.info2.FillWeight = 64.0863!
        Me.info2.HeaderText = "异常信息"
        Me.info2.Name = "info2"
        Me.info2.ReadOnly = True
        Me.info2.Width = 358
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.autor)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.forinfo2)
        Me.GroupBox1.Controls.Add(Me.forinfo1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.t2)
        Me.GroupBox1.Controls.Add(Me.t1)
        Me.GroupBox1.Controls.Add(Me.fortype)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 502)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(968, 86)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "查询与删除"
        '
        'autor
        '
        Me.autor.AutoSize = True
        Me.autor.Location = New System.Drawing.Point(8, 55)
        Me.autor.Name = "autor"
        Me.autor.Size = New System.Drawing.Size(72, 16)
        Me.autor.TabIndex = 17
        Me.autor.Text = "自动刷新"
        Me.autor.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(96, 51)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "刷新"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(289, 51)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "删除所有"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(192, 51)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "删除结果"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(743, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "异常信息"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(513, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "描述信息"
        '
        'forinfo2
        '
        Me.forinfo2.Location = New System.Drawing.Point(797, 18)
        Me.forinfo2.Name = "forinfo2"
        Me.forinfo2.Size = New System.Drawing.Size(160, 21)
        Me.forinfo2.TabIndex = 11
        '
        'forinfo1
        '
        Me.forinfo1.Location = New System.Drawing.Point(568, 18)
        Me.forinfo1.Name = "forinfo1"
        Me.forinfo1.Size = New System.Drawing.Size(160, 21)
        Me.forinfo1.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(344, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "至"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(150, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "发送时间"
        '
        't2
        '
        Me.t2.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.t2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.t2.Location = New System.Drawing.Point(364, 18)
        Me.t2.Name = "t2"
        Me.t2.Size = New System.Drawing.Size(133, 21)
        Me.t2.TabIndex = 7
        Me.t2.Value = New Date(1990, 1, 1, 0, 0, 0, 0)
        '
        't1
        '
        Me.t1.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.t1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.t1.Location = New System.Drawing.Point(206, 18)
        Me.t1.Name = "t1"
        Me.t1.Size = New System.Drawing.Size(133, 21)
        Me.t1.TabIndex = 6
        Me.t1.Value = New Date(1990, 1, 1, 0, 0, 0, 0)
        '
        'fortype
        '
        Me.fortype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fortype.FormattingEnabled = True
        Me.fortype.Items.AddRange(New Object() {"所有", "提示", "错误"})
        Me.fortype.Location = New System.Drawing.Point(62, 19)
        Me.fortype.Name = "fortype"
        Me.fortype.Size = New System.Drawing.Size(72, 20)
        Me.fortype.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "日志类型"
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 600)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "程序日志查看器"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fortype As System.Windows.Forms.ComboBox
    Friend WithEvents t2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents t1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents forinfo2 As System.Windows.Forms.TextBox
    Friend WithEvents forinfo1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents autor As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents otime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents info1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents info2 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
