Partial Class SCRFR
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pF1 = New System.Windows.Forms.TextBox()
        Me.pF2 = New System.Windows.Forms.TextBox()
        Me.pF3 = New System.Windows.Forms.TextBox()
        Me.pF4 = New System.Windows.Forms.TextBox()
        Me.科目 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.sc1 = New System.Windows.Forms.TextBox()
        Me.sc3 = New System.Windows.Forms.TextBox()
        Me.sc5 = New System.Windows.Forms.TextBox()
        Me.sc7 = New System.Windows.Forms.TextBox()
        Me.sc9 = New System.Windows.Forms.TextBox()
        Me.sc10 = New System.Windows.Forms.TextBox()
        Me.sc11 = New System.Windows.Forms.TextBox()
        Me.sc2 = New System.Windows.Forms.TextBox()
        Me.sc4 = New System.Windows.Forms.TextBox()
        Me.sc6 = New System.Windows.Forms.TextBox()
        Me.sc8 = New System.Windows.Forms.TextBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PBJBOX = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.YSPFB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NEJBOX = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.选择 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OBJPB = New System.Windows.Forms.ComboBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.MF1 = New System.Windows.Forms.TextBox()
        Me.MF2 = New System.Windows.Forms.TextBox()
        Me.MF3 = New System.Windows.Forms.TextBox()
        Me.MF4 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.DJFB4 = New System.Windows.Forms.TextBox()
        Me.DJFB3 = New System.Windows.Forms.TextBox()
        Me.DJFB2 = New System.Windows.Forms.TextBox()
        Me.DJFB1 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.DJFB5 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 11)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(125, 55)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "打开Excel文件"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(221, 121)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "平均分占"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(221, 183)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "优秀率占"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(221, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "合格率占"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(221, 214)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "学困率占"
        '
        'pF1
        '
        Me.pF1.Location = New System.Drawing.Point(292, 118)
        Me.pF1.Name = "pF1"
        Me.pF1.Size = New System.Drawing.Size(54, 25)
        Me.pF1.TabIndex = 6
        Me.pF1.Text = "30"
        Me.pF1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pF2
        '
        Me.pF2.Location = New System.Drawing.Point(292, 149)
        Me.pF2.Name = "pF2"
        Me.pF2.Size = New System.Drawing.Size(54, 25)
        Me.pF2.TabIndex = 7
        Me.pF2.Text = "30"
        Me.pF2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pF3
        '
        Me.pF3.Location = New System.Drawing.Point(294, 180)
        Me.pF3.Name = "pF3"
        Me.pF3.Size = New System.Drawing.Size(52, 25)
        Me.pF3.TabIndex = 8
        Me.pF3.Text = "20"
        Me.pF3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pF4
        '
        Me.pF4.Location = New System.Drawing.Point(292, 211)
        Me.pF4.Name = "pF4"
        Me.pF4.Size = New System.Drawing.Size(54, 25)
        Me.pF4.TabIndex = 9
        Me.pF4.Text = "20"
        Me.pF4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '科目
        '
        Me.科目.AutoSize = True
        Me.科目.ForeColor = System.Drawing.Color.Blue
        Me.科目.Location = New System.Drawing.Point(12, 95)
        Me.科目.Name = "科目"
        Me.科目.Size = New System.Drawing.Size(172, 15)
        Me.科目.TabIndex = 10
        Me.科目.Text = "请选择科目进行统计分析"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(232, 245)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 15)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "分数段参数"
        '
        'sc1
        '
        Me.sc1.Location = New System.Drawing.Point(224, 263)
        Me.sc1.Name = "sc1"
        Me.sc1.Size = New System.Drawing.Size(50, 25)
        Me.sc1.TabIndex = 12
        Me.sc1.Tag = ""
        Me.sc1.Text = "110"
        Me.sc1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc3
        '
        Me.sc3.Location = New System.Drawing.Point(224, 294)
        Me.sc3.Name = "sc3"
        Me.sc3.Size = New System.Drawing.Size(50, 25)
        Me.sc3.TabIndex = 13
        Me.sc3.Tag = ""
        Me.sc3.Text = "90"
        Me.sc3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc5
        '
        Me.sc5.Location = New System.Drawing.Point(224, 325)
        Me.sc5.Name = "sc5"
        Me.sc5.Size = New System.Drawing.Size(50, 25)
        Me.sc5.TabIndex = 14
        Me.sc5.Tag = ""
        Me.sc5.Text = "70"
        Me.sc5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc7
        '
        Me.sc7.Location = New System.Drawing.Point(224, 359)
        Me.sc7.Name = "sc7"
        Me.sc7.Size = New System.Drawing.Size(50, 25)
        Me.sc7.TabIndex = 15
        Me.sc7.Tag = ""
        Me.sc7.Text = "50"
        Me.sc7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc9
        '
        Me.sc9.Location = New System.Drawing.Point(224, 387)
        Me.sc9.Name = "sc9"
        Me.sc9.Size = New System.Drawing.Size(50, 25)
        Me.sc9.TabIndex = 16
        Me.sc9.Tag = ""
        Me.sc9.Text = "30"
        Me.sc9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc10
        '
        Me.sc10.Location = New System.Drawing.Point(295, 387)
        Me.sc10.Name = "sc10"
        Me.sc10.Size = New System.Drawing.Size(50, 25)
        Me.sc10.TabIndex = 17
        Me.sc10.Tag = ""
        Me.sc10.Text = "20"
        Me.sc10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc11
        '
        Me.sc11.Location = New System.Drawing.Point(224, 413)
        Me.sc11.Name = "sc11"
        Me.sc11.Size = New System.Drawing.Size(50, 25)
        Me.sc11.TabIndex = 18
        Me.sc11.Tag = ""
        Me.sc11.Text = "10"
        Me.sc11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc2
        '
        Me.sc2.Location = New System.Drawing.Point(295, 263)
        Me.sc2.Name = "sc2"
        Me.sc2.Size = New System.Drawing.Size(50, 25)
        Me.sc2.TabIndex = 19
        Me.sc2.Tag = ""
        Me.sc2.Text = "100"
        Me.sc2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc4
        '
        Me.sc4.Location = New System.Drawing.Point(295, 294)
        Me.sc4.Name = "sc4"
        Me.sc4.Size = New System.Drawing.Size(50, 25)
        Me.sc4.TabIndex = 20
        Me.sc4.Tag = ""
        Me.sc4.Text = "80"
        Me.sc4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc6
        '
        Me.sc6.Location = New System.Drawing.Point(295, 325)
        Me.sc6.Name = "sc6"
        Me.sc6.Size = New System.Drawing.Size(50, 25)
        Me.sc6.TabIndex = 21
        Me.sc6.Tag = ""
        Me.sc6.Text = "60"
        Me.sc6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sc8
        '
        Me.sc8.Location = New System.Drawing.Point(295, 356)
        Me.sc8.Name = "sc8"
        Me.sc8.Size = New System.Drawing.Size(50, 25)
        Me.sc8.TabIndex = 22
        Me.sc8.Tag = ""
        Me.sc8.Text = "40"
        Me.sc8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Location = New System.Drawing.Point(467, 50)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 27
        Me.DataGridView1.Size = New System.Drawing.Size(669, 475)
        Me.DataGridView1.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(277, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 15)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "年级"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(277, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 15)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "班数"
        '
        'PBJBOX
        '
        Me.PBJBOX.Location = New System.Drawing.Point(326, 67)
        Me.PBJBOX.Name = "PBJBOX"
        Me.PBJBOX.Size = New System.Drawing.Size(109, 25)
        Me.PBJBOX.TabIndex = 27
        Me.PBJBOX.Text = "10"
        Me.PBJBOX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(350, 508)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 45)
        Me.Button2.TabIndex = 28
        Me.Button2.Text = "单科统计"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'YSPFB
        '
        Me.YSPFB.Location = New System.Drawing.Point(400, 419)
        Me.YSPFB.Name = "YSPFB"
        Me.YSPFB.Size = New System.Drawing.Size(50, 25)
        Me.YSPFB.TabIndex = 29
        Me.YSPFB.Tag = ""
        Me.YSPFB.Text = "20"
        Me.YSPFB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(334, 423)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 15)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "前后占%"
        '
        'Button3
        '
        Me.Button3.Enabled = False
        Me.Button3.Location = New System.Drawing.Point(906, 13)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(84, 31)
        Me.Button3.TabIndex = 31
        Me.Button3.Text = "单项导出"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(510, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(109, 20)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "成绩统计表"
        '
        'NEJBOX
        '
        Me.NEJBOX.FormattingEnabled = True
        Me.NEJBOX.Items.AddRange(New Object() {"初一", "初二", "初三", "初四", "高一", "高二", "高三", "小一", "小二", "小三", "小四", "小五", "小六"})
        Me.NEJBOX.Location = New System.Drawing.Point(326, 12)
        Me.NEJBOX.Name = "NEJBOX"
        Me.NEJBOX.Size = New System.Drawing.Size(109, 23)
        Me.NEJBOX.TabIndex = 33
        Me.NEJBOX.Text = "初三"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(998, 12)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(81, 31)
        Me.Button4.TabIndex = 34
        Me.Button4.Text = "一键导出"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridView2.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.选择})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView2.Location = New System.Drawing.Point(12, 113)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowTemplate.Height = 27
        Me.DataGridView2.Size = New System.Drawing.Size(203, 396)
        Me.DataGridView2.TabIndex = 36
        '
        '选择
        '
        Me.选择.HeaderText = "选择"
        Me.选择.Name = "选择"
        Me.选择.Width = 43
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(12, 550)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(195, 56)
        Me.Button5.TabIndex = 37
        Me.Button5.Text = "保存参数"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(154, 515)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(56, 28)
        Me.Button6.TabIndex = 38
        Me.Button6.Text = "删除"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(478, 603)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 14)
        Me.Label11.TabIndex = 39
        Me.Label11.Text = "备注"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(86, 516)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(56, 27)
        Me.Button7.TabIndex = 40
        Me.Button7.Text = "编辑"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(12, 516)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(56, 27)
        Me.Button8.TabIndex = 41
        Me.Button8.Text = "新增"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(277, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 15)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "班别"
        '
        'OBJPB
        '
        Me.OBJPB.FormattingEnabled = True
        Me.OBJPB.Location = New System.Drawing.Point(326, 38)
        Me.OBJPB.Name = "OBJPB"
        Me.OBJPB.Size = New System.Drawing.Size(109, 23)
        Me.OBJPB.TabIndex = 45
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(235, 508)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(100, 43)
        Me.Button9.TabIndex = 46
        Me.Button9.Text = "总分排序"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(235, 561)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(100, 45)
        Me.Button10.TabIndex = 47
        Me.Button10.Text = "单班统计"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(351, 562)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(100, 43)
        Me.Button11.TabIndex = 49
        Me.Button11.Text = "年级汇总"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(154, 6)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(117, 29)
        Me.Button12.TabIndex = 50
        Me.Button12.Text = "数据汇合"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(154, 37)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(117, 29)
        Me.Button13.TabIndex = 51
        Me.Button13.Text = "进步比较"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(347, 183)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 15)
        Me.Label13.TabIndex = 52
        Me.Label13.Text = "合格分"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(347, 122)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 15)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "优秀分"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(347, 214)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 15)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "学困分"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(347, 152)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(52, 15)
        Me.Label16.TabIndex = 55
        Me.Label16.Text = "良好分"
        '
        'MF1
        '
        Me.MF1.Location = New System.Drawing.Point(401, 118)
        Me.MF1.Name = "MF1"
        Me.MF1.Size = New System.Drawing.Size(60, 25)
        Me.MF1.TabIndex = 56
        Me.MF1.Text = "0.85"
        Me.MF1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MF2
        '
        Me.MF2.Location = New System.Drawing.Point(401, 152)
        Me.MF2.Name = "MF2"
        Me.MF2.Size = New System.Drawing.Size(60, 25)
        Me.MF2.TabIndex = 57
        Me.MF2.Text = "0.75"
        Me.MF2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MF3
        '
        Me.MF3.Location = New System.Drawing.Point(401, 183)
        Me.MF3.Name = "MF3"
        Me.MF3.Size = New System.Drawing.Size(60, 25)
        Me.MF3.TabIndex = 58
        Me.MF3.Text = "0.6"
        Me.MF3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MF4
        '
        Me.MF4.Location = New System.Drawing.Point(401, 211)
        Me.MF4.Name = "MF4"
        Me.MF4.Size = New System.Drawing.Size(60, 25)
        Me.MF4.TabIndex = 59
        Me.MF4.Text = "0.3"
        Me.MF4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(353, 95)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 15)
        Me.Label17.TabIndex = 60
        Me.Label17.Text = "四分值满分系数"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(280, 266)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(15, 15)
        Me.Label18.TabIndex = 61
        Me.Label18.Text = "-"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Location = New System.Drawing.Point(280, 297)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(15, 15)
        Me.Label19.TabIndex = 62
        Me.Label19.Text = "-"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Red
        Me.Label20.Location = New System.Drawing.Point(280, 328)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(15, 15)
        Me.Label20.TabIndex = 63
        Me.Label20.Text = "-"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Red
        Me.Label21.Location = New System.Drawing.Point(280, 359)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(15, 15)
        Me.Label21.TabIndex = 64
        Me.Label21.Text = "-"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Red
        Me.Label22.Location = New System.Drawing.Point(280, 390)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(15, 15)
        Me.Label22.TabIndex = 65
        Me.Label22.Text = "-"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(221, 95)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 15)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "科目综合分占比%"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(235, 462)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(120, 18)
        Me.CheckBox1.TabIndex = 67
        Me.CheckBox1.Text = "呈现ABCDE等级"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.Blue
        Me.Label24.Location = New System.Drawing.Point(359, 243)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(105, 15)
        Me.Label24.TabIndex = 68
        Me.Label24.Text = "等级比例参数%"
        '
        'DJFB4
        '
        Me.DJFB4.Location = New System.Drawing.Point(401, 354)
        Me.DJFB4.Name = "DJFB4"
        Me.DJFB4.Size = New System.Drawing.Size(50, 25)
        Me.DJFB4.TabIndex = 72
        Me.DJFB4.Tag = ""
        Me.DJFB4.Text = "20"
        Me.DJFB4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DJFB3
        '
        Me.DJFB3.Location = New System.Drawing.Point(401, 323)
        Me.DJFB3.Name = "DJFB3"
        Me.DJFB3.Size = New System.Drawing.Size(50, 25)
        Me.DJFB3.TabIndex = 71
        Me.DJFB3.Tag = ""
        Me.DJFB3.Text = "30"
        Me.DJFB3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DJFB2
        '
        Me.DJFB2.Location = New System.Drawing.Point(401, 292)
        Me.DJFB2.Name = "DJFB2"
        Me.DJFB2.Size = New System.Drawing.Size(50, 25)
        Me.DJFB2.TabIndex = 70
        Me.DJFB2.Tag = ""
        Me.DJFB2.Text = "30"
        Me.DJFB2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DJFB1
        '
        Me.DJFB1.Location = New System.Drawing.Point(401, 261)
        Me.DJFB1.Name = "DJFB1"
        Me.DJFB1.Size = New System.Drawing.Size(50, 25)
        Me.DJFB1.TabIndex = 69
        Me.DJFB1.Tag = ""
        Me.DJFB1.Text = "15"
        Me.DJFB1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(380, 264)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(15, 15)
        Me.Label25.TabIndex = 73
        Me.Label25.Text = "A"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(380, 295)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(15, 15)
        Me.Label26.TabIndex = 74
        Me.Label26.Text = "B"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.Blue
        Me.Label27.Location = New System.Drawing.Point(380, 326)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(15, 15)
        Me.Label27.TabIndex = 75
        Me.Label27.Text = "C"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.Blue
        Me.Label28.Location = New System.Drawing.Point(380, 360)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(15, 15)
        Me.Label28.TabIndex = 76
        Me.Label28.Text = "D"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.Blue
        Me.Label29.Location = New System.Drawing.Point(380, 392)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(15, 15)
        Me.Label29.TabIndex = 77
        Me.Label29.Text = "E"
        '
        'DJFB5
        '
        Me.DJFB5.Location = New System.Drawing.Point(401, 388)
        Me.DJFB5.Name = "DJFB5"
        Me.DJFB5.Size = New System.Drawing.Size(50, 25)
        Me.DJFB5.TabIndex = 78
        Me.DJFB5.Tag = ""
        Me.DJFB5.Text = "5"
        Me.DJFB5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(235, 441)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(141, 18)
        Me.CheckBox2.TabIndex = 79
        Me.CheckBox2.Text = "等级按四分或比例"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(497, 247)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(600, 25)
        Me.ProgressBar1.TabIndex = 80
        Me.ProgressBar1.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(361, 462)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(99, 18)
        Me.CheckBox3.TabIndex = 81
        Me.CheckBox3.Text = "显示单科名"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox4.Location = New System.Drawing.Point(1085, 21)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(57, 18)
        Me.CheckBox4.TabIndex = 82
        Me.CheckBox4.Text = "全科"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.AutoSize = True
        Me.Button14.Location = New System.Drawing.Point(608, 544)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(77, 41)
        Me.Button14.TabIndex = 85
        Me.Button14.Text = "打印字体"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.AutoSize = True
        Me.Button15.Location = New System.Drawing.Point(703, 544)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(77, 41)
        Me.Button15.TabIndex = 86
        Me.Button15.Text = "页面设置"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.AutoSize = True
        Me.Button16.Location = New System.Drawing.Point(896, 544)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(77, 41)
        Me.Button16.TabIndex = 87
        Me.Button16.Text = "打印预览"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(993, 556)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(104, 19)
        Me.CheckBox5.TabIndex = 88
        Me.CheckBox5.Text = "打印成绩条"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label23.Location = New System.Drawing.Point(478, 536)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(112, 15)
        Me.Label23.TabIndex = 90
        Me.Label23.Text = "打印行高比缩放"
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"80", "90", "100", "110", "120", "130", "140", "150"})
        Me.ComboBox1.Location = New System.Drawing.Point(481, 562)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(109, 23)
        Me.ComboBox1.TabIndex = 89
        Me.ComboBox1.Text = "90"
        '
        'Button17
        '
        Me.Button17.AutoSize = True
        Me.Button17.Location = New System.Drawing.Point(799, 544)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(77, 41)
        Me.Button17.TabIndex = 91
        Me.Button17.Text = "选打印机"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Font = New System.Drawing.Font("宋体", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox6.Location = New System.Drawing.Point(235, 484)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(106, 18)
        Me.CheckBox6.TabIndex = 92
        Me.CheckBox6.Text = "按级/班呈现"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'SCRFR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1149, 644)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.DJFB5)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.DJFB4)
        Me.Controls.Add(Me.DJFB3)
        Me.Controls.Add(Me.DJFB2)
        Me.Controls.Add(Me.DJFB1)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.MF4)
        Me.Controls.Add(Me.MF3)
        Me.Controls.Add(Me.MF2)
        Me.Controls.Add(Me.MF1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.OBJPB)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.NEJBOX)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.YSPFB)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PBJBOX)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.sc8)
        Me.Controls.Add(Me.sc6)
        Me.Controls.Add(Me.sc4)
        Me.Controls.Add(Me.sc2)
        Me.Controls.Add(Me.sc11)
        Me.Controls.Add(Me.sc10)
        Me.Controls.Add(Me.sc9)
        Me.Controls.Add(Me.sc7)
        Me.Controls.Add(Me.sc5)
        Me.Controls.Add(Me.sc3)
        Me.Controls.Add(Me.sc1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.科目)
        Me.Controls.Add(Me.pF4)
        Me.Controls.Add(Me.pF3)
        Me.Controls.Add(Me.pF2)
        Me.Controls.Add(Me.pF1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "SCRFR"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "成绩统计"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
