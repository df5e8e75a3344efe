Partial Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picttop = New System.Windows.Forms.Panel()
        Me.Panel_foot = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btn_delete = New System.Windows.Forms.Button()
        Me.Panel_update = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Panel_AutoPause = New System.Windows.Forms.Panel()
        Me.lbl_workTime = New System.Windows.Forms.Label()
        Me.PictureBox_time = New System.Windows.Forms.PictureBox()
        Me.Panel_timeMode = New System.Windows.Forms.Panel()
        Me.radioBtn_timeMode_night = New System.Windows.Forms.RadioButton()
        Me.radioBtn_timeMode_day = New System.Windows.Forms.RadioButton()
        Me.txtscan = New System.Windows.Forms.TextBox()
        Me.vsContent = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.textFQtyDD = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtprice = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel_dateRight = New System.Windows.Forms.Panel()
        Me.txtss = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_BillNoToGX = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmb_gx = New System.Windows.Forms.ComboBox()
        Me.txtEmpCode = New System.Windows.Forms.TextBox()
        Me.cmb_gx_label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_EmpName = New System.Windows.Forms.Label()
        Me.txtwl = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.picttop2 = New System.Windows.Forms.Panel()
        Me.Panel_foot2 = New System.Windows.Forms.Panel()
        Me.btn_delete2 = New System.Windows.Forms.Button()
        Me.txtscan2 = New System.Windows.Forms.TextBox()
        Me.vsContent2 = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.picttop3 = New System.Windows.Forms.Panel()
        Me.Panel_foot3 = New System.Windows.Forms.Panel()
        Me.btn_delete3 = New System.Windows.Forms.Button()
        Me.Panel_update3 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txt_FBLYY3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_FQtyBLP3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.vsContent3 = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Timer_pause = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnurefresh = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnuAutoRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexit = New System.Windows.Forms.ToolStripButton()
        Me.autoRefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.picttop.SuspendLayout()
        Me.Panel_foot.SuspendLayout()
        Me.Panel_update.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel_AutoPause.SuspendLayout()
        CType(Me.PictureBox_time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_timeMode.SuspendLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Panel_dateRight.SuspendLayout()
        Me.picttop2.SuspendLayout()
        Me.Panel_foot2.SuspendLayout()
        CType(Me.vsContent2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.picttop3.SuspendLayout()
        Me.Panel_foot3.SuspendLayout()
        Me.Panel_update3.SuspendLayout()
        CType(Me.vsContent3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'picttop
        '
        Me.picttop.BackColor = System.Drawing.SystemColors.Control
        Me.picttop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop.Controls.Add(Me.Panel_foot)
        Me.picttop.Controls.Add(Me.Panel_update)
        Me.picttop.Controls.Add(Me.txtscan)
        Me.picttop.Controls.Add(Me.vsContent)
        Me.picttop.Controls.Add(Me.Panel1)
        Me.picttop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop.Location = New System.Drawing.Point(13, 179)
        Me.picttop.Name = "picttop"
        Me.picttop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop.Size = New System.Drawing.Size(494, 477)
        Me.picttop.TabIndex = 0
        Me.picttop.TabStop = True
        '
        'Panel_foot
        '
        Me.Panel_foot.Controls.Add(Me.Button2)
        Me.Panel_foot.Controls.Add(Me.btn_delete)
        Me.Panel_foot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot.Location = New System.Drawing.Point(0, 445)
        Me.Panel_foot.Name = "Panel_foot"
        Me.Panel_foot.Size = New System.Drawing.Size(492, 30)
        Me.Panel_foot.TabIndex = 38
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(93, 2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 26)
        Me.Button2.TabIndex = 21
        Me.Button2.Text = "执行"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btn_delete
        '
        Me.btn_delete.Location = New System.Drawing.Point(7, 2)
        Me.btn_delete.Name = "btn_delete"
        Me.btn_delete.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete.TabIndex = 20
        Me.btn_delete.Text = "撤销"
        Me.btn_delete.UseVisualStyleBackColor = True
        '
        'Panel_update
        '
        Me.Panel_update.Controls.Add(Me.Panel2)
        Me.Panel_update.Controls.Add(Me.Panel_AutoPause)
        Me.Panel_update.Controls.Add(Me.Panel_timeMode)
        Me.Panel_update.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_update.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel_update.Location = New System.Drawing.Point(0, 100)
        Me.Panel_update.Name = "Panel_update"
        Me.Panel_update.Size = New System.Drawing.Size(492, 40)
        Me.Panel_update.TabIndex = 36
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButton1)
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Controls.Add(Me.RadioButton3)
        Me.Panel2.Location = New System.Drawing.Point(6, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(191, 28)
        Me.Panel2.TabIndex = 58
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(131, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(58, 20)
        Me.RadioButton1.TabIndex = 3
        Me.RadioButton1.Text = "完工"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(67, 4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(58, 20)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "暂停"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(3, 4)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(58, 20)
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "启动"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'Panel_AutoPause
        '
        Me.Panel_AutoPause.Controls.Add(Me.lbl_workTime)
        Me.Panel_AutoPause.Controls.Add(Me.PictureBox_time)
        Me.Panel_AutoPause.Location = New System.Drawing.Point(264, 6)
        Me.Panel_AutoPause.Name = "Panel_AutoPause"
        Me.Panel_AutoPause.Size = New System.Drawing.Size(100, 28)
        Me.Panel_AutoPause.TabIndex = 58
        '
        'lbl_workTime
        '
        Me.lbl_workTime.AutoSize = True
        Me.lbl_workTime.BackColor = System.Drawing.SystemColors.Highlight
        Me.lbl_workTime.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lbl_workTime.Location = New System.Drawing.Point(21, 4)
        Me.lbl_workTime.Name = "lbl_workTime"
        Me.lbl_workTime.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.lbl_workTime.Size = New System.Drawing.Size(72, 20)
        Me.lbl_workTime.TabIndex = 48
        Me.lbl_workTime.Text = "下班时间"
        '
        'PictureBox_time
        '
        Me.PictureBox_time.Image = Global.PrileRia.My.Resources.Resources.time_circle
        Me.PictureBox_time.Location = New System.Drawing.Point(3, 6)
        Me.PictureBox_time.Name = "PictureBox_time"
        Me.PictureBox_time.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox_time.TabIndex = 51
        Me.PictureBox_time.TabStop = False
        '
        'Panel_timeMode
        '
        Me.Panel_timeMode.Controls.Add(Me.radioBtn_timeMode_night)
        Me.Panel_timeMode.Controls.Add(Me.radioBtn_timeMode_day)
        Me.Panel_timeMode.Location = New System.Drawing.Point(365, 6)
        Me.Panel_timeMode.Name = "Panel_timeMode"
        Me.Panel_timeMode.Size = New System.Drawing.Size(124, 28)
        Me.Panel_timeMode.TabIndex = 59
        '
        'radioBtn_timeMode_night
        '
        Me.radioBtn_timeMode_night.AutoSize = True
        Me.radioBtn_timeMode_night.Location = New System.Drawing.Point(61, 5)
        Me.radioBtn_timeMode_night.Name = "radioBtn_timeMode_night"
        Me.radioBtn_timeMode_night.Size = New System.Drawing.Size(58, 20)
        Me.radioBtn_timeMode_night.TabIndex = 50
        Me.radioBtn_timeMode_night.Text = "夜班"
        Me.radioBtn_timeMode_night.UseVisualStyleBackColor = True
        '
        'radioBtn_timeMode_day
        '
        Me.radioBtn_timeMode_day.AutoSize = True
        Me.radioBtn_timeMode_day.Checked = True
        Me.radioBtn_timeMode_day.Location = New System.Drawing.Point(5, 5)
        Me.radioBtn_timeMode_day.Name = "radioBtn_timeMode_day"
        Me.radioBtn_timeMode_day.Size = New System.Drawing.Size(58, 20)
        Me.radioBtn_timeMode_day.TabIndex = 49
        Me.radioBtn_timeMode_day.TabStop = True
        Me.radioBtn_timeMode_day.Text = "白班"
        Me.radioBtn_timeMode_day.UseVisualStyleBackColor = True
        '
        'txtscan
        '
        Me.txtscan.AcceptsReturn = True
        Me.txtscan.BackColor = System.Drawing.SystemColors.Window
        Me.txtscan.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtscan.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtscan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscan.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtscan.Location = New System.Drawing.Point(0, 28)
        Me.txtscan.MaxLength = 0
        Me.txtscan.Multiline = True
        Me.txtscan.Name = "txtscan"
        Me.txtscan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscan.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtscan.Size = New System.Drawing.Size(492, 72)
        Me.txtscan.TabIndex = 1
        Me.txtscan.WordWrap = False
        '
        'vsContent
        '
        Me.vsContent.Location = New System.Drawing.Point(27, 219)
        Me.vsContent.Name = "vsContent"
        Me.vsContent.Size = New System.Drawing.Size(412, 155)
        Me.vsContent.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(492, 28)
        Me.Panel1.TabIndex = 60
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(4, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(152, 16)
        Me.Label11.TabIndex = 65
        Me.Label11.Text = "职员记录(职员代码)"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.textFQtyDD)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.txtprice)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Panel_dateRight)
        Me.Frame1.Controls.Add(Me.txtwl)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Frame1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 48)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1527, 113)
        Me.Frame1.TabIndex = 31
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "数据过滤"
        '
        'textFQtyDD
        '
        Me.textFQtyDD.AcceptsReturn = True
        Me.textFQtyDD.BackColor = System.Drawing.SystemColors.Window
        Me.textFQtyDD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.textFQtyDD.Location = New System.Drawing.Point(702, 70)
        Me.textFQtyDD.MaxLength = 0
        Me.textFQtyDD.Name = "textFQtyDD"
        Me.textFQtyDD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.textFQtyDD.Size = New System.Drawing.Size(153, 26)
        Me.textFQtyDD.TabIndex = 59
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(623, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 60
        Me.Label3.Text = "订单数量："
        '
        'txtprice
        '
        Me.txtprice.AcceptsReturn = True
        Me.txtprice.BackColor = System.Drawing.SystemColors.Window
        Me.txtprice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtprice.Location = New System.Drawing.Point(451, 70)
        Me.txtprice.MaxLength = 0
        Me.txtprice.Name = "txtprice"
        Me.txtprice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtprice.Size = New System.Drawing.Size(153, 26)
        Me.txtprice.TabIndex = 57
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(374, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "工序单价："
        '
        'Panel_dateRight
        '
        Me.Panel_dateRight.Controls.Add(Me.txtss)
        Me.Panel_dateRight.Controls.Add(Me.Label4)
        Me.Panel_dateRight.Controls.Add(Me.txt_BillNoToGX)
        Me.Panel_dateRight.Controls.Add(Me.Label18)
        Me.Panel_dateRight.Controls.Add(Me.cmb_gx)
        Me.Panel_dateRight.Controls.Add(Me.txtEmpCode)
        Me.Panel_dateRight.Controls.Add(Me.cmb_gx_label)
        Me.Panel_dateRight.Controls.Add(Me.Label1)
        Me.Panel_dateRight.Controls.Add(Me.lbl_EmpName)
        Me.Panel_dateRight.Location = New System.Drawing.Point(3, 28)
        Me.Panel_dateRight.Name = "Panel_dateRight"
        Me.Panel_dateRight.Size = New System.Drawing.Size(1218, 31)
        Me.Panel_dateRight.TabIndex = 56
        '
        'txtss
        '
        Me.txtss.AcceptsReturn = True
        Me.txtss.BackColor = System.Drawing.SystemColors.Window
        Me.txtss.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtss.Location = New System.Drawing.Point(950, 3)
        Me.txtss.MaxLength = 0
        Me.txtss.Name = "txtss"
        Me.txtss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtss.Size = New System.Drawing.Size(265, 26)
        Me.txtss.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(871, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 60
        Me.Label4.Text = "模糊搜索："
        '
        'txt_BillNoToGX
        '
        Me.txt_BillNoToGX.AcceptsReturn = True
        Me.txt_BillNoToGX.BackColor = System.Drawing.SystemColors.Window
        Me.txt_BillNoToGX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_BillNoToGX.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txt_BillNoToGX.Location = New System.Drawing.Point(464, 3)
        Me.txt_BillNoToGX.MaxLength = 0
        Me.txt_BillNoToGX.Name = "txt_BillNoToGX"
        Me.txt_BillNoToGX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt_BillNoToGX.Size = New System.Drawing.Size(139, 26)
        Me.txt_BillNoToGX.TabIndex = 58
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(371, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 16)
        Me.Label18.TabIndex = 57
        Me.Label18.Text = "全程订单号："
        '
        'cmb_gx
        '
        Me.cmb_gx.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmb_gx.FormattingEnabled = True
        Me.cmb_gx.Location = New System.Drawing.Point(668, 3)
        Me.cmb_gx.Name = "cmb_gx"
        Me.cmb_gx.Size = New System.Drawing.Size(186, 27)
        Me.cmb_gx.TabIndex = 53
        Me.cmb_gx.Visible = False
        '
        'txtEmpCode
        '
        Me.txtEmpCode.AcceptsReturn = True
        Me.txtEmpCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmpCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEmpCode.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtEmpCode.Location = New System.Drawing.Point(135, 3)
        Me.txtEmpCode.MaxLength = 0
        Me.txtEmpCode.Name = "txtEmpCode"
        Me.txtEmpCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEmpCode.Size = New System.Drawing.Size(139, 26)
        Me.txtEmpCode.TabIndex = 44
        '
        'cmb_gx_label
        '
        Me.cmb_gx_label.AutoSize = True
        Me.cmb_gx_label.ForeColor = System.Drawing.SystemColors.Highlight
        Me.cmb_gx_label.Location = New System.Drawing.Point(622, 8)
        Me.cmb_gx_label.Name = "cmb_gx_label"
        Me.cmb_gx_label.Size = New System.Drawing.Size(56, 16)
        Me.cmb_gx_label.TabIndex = 52
        Me.cmb_gx_label.Text = "工序："
        Me.cmb_gx_label.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "职员代码(组长)："
        '
        'lbl_EmpName
        '
        Me.lbl_EmpName.AutoSize = True
        Me.lbl_EmpName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_EmpName.Location = New System.Drawing.Point(277, 8)
        Me.lbl_EmpName.Name = "lbl_EmpName"
        Me.lbl_EmpName.Size = New System.Drawing.Size(72, 16)
        Me.lbl_EmpName.TabIndex = 18
        Me.lbl_EmpName.Text = "职员名称"
        '
        'txtwl
        '
        Me.txtwl.AcceptsReturn = True
        Me.txtwl.BackColor = System.Drawing.SystemColors.Window
        Me.txtwl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtwl.Location = New System.Drawing.Point(87, 70)
        Me.txtwl.MaxLength = 0
        Me.txtwl.Name = "txtwl"
        Me.txtwl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtwl.Size = New System.Drawing.Size(265, 26)
        Me.txtwl.TabIndex = 36
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(8, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "料号信息："
        '
        'picttop2
        '
        Me.picttop2.BackColor = System.Drawing.SystemColors.Control
        Me.picttop2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop2.Controls.Add(Me.Panel_foot2)
        Me.picttop2.Controls.Add(Me.txtscan2)
        Me.picttop2.Controls.Add(Me.vsContent2)
        Me.picttop2.Controls.Add(Me.Panel3)
        Me.picttop2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop2.Location = New System.Drawing.Point(528, 179)
        Me.picttop2.Name = "picttop2"
        Me.picttop2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop2.Size = New System.Drawing.Size(494, 477)
        Me.picttop2.TabIndex = 32
        Me.picttop2.TabStop = True
        '
        'Panel_foot2
        '
        Me.Panel_foot2.Controls.Add(Me.btn_delete2)
        Me.Panel_foot2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot2.Location = New System.Drawing.Point(0, 445)
        Me.Panel_foot2.Name = "Panel_foot2"
        Me.Panel_foot2.Size = New System.Drawing.Size(492, 30)
        Me.Panel_foot2.TabIndex = 39
        '
        'btn_delete2
        '
        Me.btn_delete2.Location = New System.Drawing.Point(7, 2)
        Me.btn_delete2.Name = "btn_delete2"
        Me.btn_delete2.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete2.TabIndex = 20
        Me.btn_delete2.Text = "删除"
        Me.btn_delete2.UseVisualStyleBackColor = True
        '
        'txtscan2
        '
        Me.txtscan2.AcceptsReturn = True
        Me.txtscan2.BackColor = System.Drawing.SystemColors.Window
        Me.txtscan2.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtscan2.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtscan2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscan2.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtscan2.Location = New System.Drawing.Point(0, 28)
        Me.txtscan2.MaxLength = 0
        Me.txtscan2.Multiline = True
        Me.txtscan2.Name = "txtscan2"
        Me.txtscan2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscan2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtscan2.Size = New System.Drawing.Size(492, 72)
        Me.txtscan2.TabIndex = 1
        Me.txtscan2.WordWrap = False
        '
        'vsContent2
        '
        Me.vsContent2.Location = New System.Drawing.Point(17, 224)
        Me.vsContent2.Name = "vsContent2"
        Me.vsContent2.Size = New System.Drawing.Size(341, 121)
        Me.vsContent2.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(492, 28)
        Me.Panel3.TabIndex = 63
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(4, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(136, 16)
        Me.Label9.TabIndex = 64
        Me.Label9.Text = "良品记录(序列号)"
        '
        'picttop3
        '
        Me.picttop3.BackColor = System.Drawing.SystemColors.Control
        Me.picttop3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop3.Controls.Add(Me.Panel_foot3)
        Me.picttop3.Controls.Add(Me.Panel_update3)
        Me.picttop3.Controls.Add(Me.vsContent3)
        Me.picttop3.Controls.Add(Me.Panel4)
        Me.picttop3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop3.Location = New System.Drawing.Point(1033, 179)
        Me.picttop3.Name = "picttop3"
        Me.picttop3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop3.Size = New System.Drawing.Size(494, 477)
        Me.picttop3.TabIndex = 33
        Me.picttop3.TabStop = True
        '
        'Panel_foot3
        '
        Me.Panel_foot3.Controls.Add(Me.btn_delete3)
        Me.Panel_foot3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot3.Location = New System.Drawing.Point(0, 445)
        Me.Panel_foot3.Name = "Panel_foot3"
        Me.Panel_foot3.Size = New System.Drawing.Size(492, 30)
        Me.Panel_foot3.TabIndex = 39
        '
        'btn_delete3
        '
        Me.btn_delete3.Location = New System.Drawing.Point(7, 2)
        Me.btn_delete3.Name = "btn_delete3"
        Me.btn_delete3.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete3.TabIndex = 20
        Me.btn_delete3.Text = "删除"
        Me.btn_delete3.UseVisualStyleBackColor = True
        '
        'Panel_update3
        '
        Me.Panel_update3.Controls.Add(Me.Button1)
        Me.Panel_update3.Controls.Add(Me.txt_FBLYY3)
        Me.Panel_update3.Controls.Add(Me.Label6)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyBLP3)
        Me.Panel_update3.Controls.Add(Me.Label5)
        Me.Panel_update3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_update3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel_update3.Location = New System.Drawing.Point(0, 28)
        Me.Panel_update3.Name = "Panel_update3"
        Me.Panel_update3.Size = New System.Drawing.Size(492, 72)
        Me.Panel_update3.TabIndex = 35
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(406, 38)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 26)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "确认"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txt_FBLYY3
        '
        Me.txt_FBLYY3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FBLYY3.Location = New System.Drawing.Point(249, 6)
        Me.txt_FBLYY3.Name = "txt_FBLYY3"
        Me.txt_FBLYY3.Size = New System.Drawing.Size(237, 26)
        Me.txt_FBLYY3.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(170, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "不良原因："
        '
        'txt_FQtyBLP3
        '
        Me.txt_FQtyBLP3.Location = New System.Drawing.Point(63, 6)
        Me.txt_FQtyBLP3.Name = "txt_FQtyBLP3"
        Me.txt_FQtyBLP3.Size = New System.Drawing.Size(98, 26)
        Me.txt_FQtyBLP3.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "序列号："
        '
        'vsContent3
        '
        Me.vsContent3.Location = New System.Drawing.Point(21, 267)
        Me.vsContent3.Name = "vsContent3"
        Me.vsContent3.Size = New System.Drawing.Size(341, 121)
        Me.vsContent3.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label12)
        Me.Panel4.Controls.Add(Me.TextBox2)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(492, 28)
        Me.Panel4.TabIndex = 61
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(3, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(152, 16)
        Me.Label8.TabIndex = 63
        Me.Label8.Text = "不良品记录(序列号)"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurefresh, Me.mnuexit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1527, 48)
        Me.ToolStrip1.TabIndex = 39
        Me.ToolStrip1.Text = "主菜单"
        '
        'mnurefresh
        '
        Me.mnurefresh.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAutoRefresh})
        Me.mnurefresh.Image = Global.PrileRia.My.Resources.Resources._05刷新
        Me.mnurefresh.Name = "mnurefresh"
        Me.mnurefresh.Size = New System.Drawing.Size(48, 45)
        Me.mnurefresh.Text = "刷新"
        Me.mnurefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnuAutoRefresh
        '
        Me.mnuAutoRefresh.CheckOnClick = True
        Me.mnuAutoRefresh.Name = "mnuAutoRefresh"
        Me.mnuAutoRefresh.Size = New System.Drawing.Size(180, 22)
        Me.mnuAutoRefresh.Text = "自动刷新"
        '
        'mnuexit
        '
        Me.mnuexit.Image = Global.PrileRia.My.Resources.Resources._99退出
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(36, 45)
        Me.mnuexit.Text = "退出"
        Me.mnuexit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(351, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(56, 26)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "小计："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.TextBox1.Location = New System.Drawing.Point(407, 0)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(83, 26)
        Me.TextBox1.TabIndex = 66
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.TextBox2.Location = New System.Drawing.Point(407, 0)
        Me.TextBox2.MaxLength = 0
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2.Size = New System.Drawing.Size(83, 26)
        Me.TextBox2.TabIndex = 68
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(351, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(56, 26)
        Me.Label12.TabIndex = 67
        Me.Label12.Text = "小计："
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmBillJXCEntryDTHB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1527, 672)
        Me.Controls.Add(Me.picttop3)
        Me.Controls.Add(Me.picttop2)
        Me.Controls.Add(Me.picttop)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MinimizeBox = False
        Me.Name = "frmBillJXCEntryDTHB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工序扫码过程表（计时）"
        Me.picttop.ResumeLayout(False)
        Me.picttop.PerformLayout()
        Me.Panel_foot.ResumeLayout(False)
        Me.Panel_update.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_AutoPause.ResumeLayout(False)
        Me.Panel_AutoPause.PerformLayout()
        CType(Me.PictureBox_time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_timeMode.ResumeLayout(False)
        Me.Panel_timeMode.PerformLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Panel_dateRight.ResumeLayout(False)
        Me.Panel_dateRight.PerformLayout()
        Me.picttop2.ResumeLayout(False)
        Me.picttop2.PerformLayout()
        Me.Panel_foot2.ResumeLayout(False)
        CType(Me.vsContent2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.picttop3.ResumeLayout(False)
        Me.Panel_foot3.ResumeLayout(False)
        Me.Panel_update3.ResumeLayout(False)
        Me.Panel_update3.PerformLayout()
        CType(Me.vsContent3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
