Partial Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txt_FMinuteYC = New System.Windows.Forms.TextBox()
        Me.txt_FMinuteYC2 = New System.Windows.Forms.TextBox()
        Me.txt_FMinuteYC3 = New System.Windows.Forms.TextBox()
        Me.txt_FJJR = New System.Windows.Forms.TextBox()
        Me.picttop = New System.Windows.Forms.Panel()
        Me.Panel_foot = New System.Windows.Forms.Panel()
        Me.btn_BatchCompleted = New System.Windows.Forms.Button()
        Me.btn_BatchPause = New System.Windows.Forms.Button()
        Me.btn_delete = New System.Windows.Forms.Button()
        Me.Panel_update = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdo_pg = New System.Windows.Forms.RadioButton()
        Me.rdo_qd = New System.Windows.Forms.RadioButton()
        Me.Label_FJJR = New System.Windows.Forms.Label()
        Me.txt_FSeqNo = New System.Windows.Forms.TextBox()
        Me.Label_FSeqNo = New System.Windows.Forms.Label()
        Me.btn_print = New System.Windows.Forms.Button()
        Me.dtp_FEntryDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Label_FEntryDate1 = New System.Windows.Forms.Label()
        Me.btn_BatchUpdate = New System.Windows.Forms.Button()
        Me.txt_FQtyJH = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txt_FSubGroup1 = New System.Windows.Forms.TextBox()
        Me.txt_FEntryText31 = New System.Windows.Forms.TextBox()
        Me.Label_FSubGroup1 = New System.Windows.Forms.Label()
        Me.lbl_FQtyDD = New System.Windows.Forms.Label()
        Me.Label_FEntryText31 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lbl_FGXName = New System.Windows.Forms.Label()
        Me.txt_FGXCode = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txt_FJTNumber = New System.Windows.Forms.TextBox()
        Me.Label_FJTNumber = New System.Windows.Forms.Label()
        Me.btn_update = New System.Windows.Forms.Button()
        Me.txt_FNote = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtscan = New System.Windows.Forms.TextBox()
        Me.vsContent = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel_JS = New System.Windows.Forms.Panel()
        Me.btnFixList = New System.Windows.Forms.Button()
        Me.Label_Js_task = New System.Windows.Forms.Label()
        Me.btn_JsChange = New System.Windows.Forms.Button()
        Me.btn_EmpJsCount = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmbDeptMangers = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Panel_timeMode = New System.Windows.Forms.Panel()
        Me.radioBtn_timeMode_night = New System.Windows.Forms.RadioButton()
        Me.radioBtn_timeMode_day = New System.Windows.Forms.RadioButton()
        Me.Panel_AutoPause = New System.Windows.Forms.Panel()
        Me.lbl_workTime = New System.Windows.Forms.Label()
        Me.PictureBox_time = New System.Windows.Forms.PictureBox()
        Me.chkusedate = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rdo_prevGx = New System.Windows.Forms.RadioButton()
        Me.rdo_nowGx = New System.Windows.Forms.RadioButton()
        Me.rdo_allGx = New System.Windows.Forms.RadioButton()
        Me.Panel_dateRight = New System.Windows.Forms.Panel()
        Me.txt_BillNoToGX = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmb_gx = New System.Windows.Forms.ComboBox()
        Me.txtEmpCode = New System.Windows.Forms.TextBox()
        Me.cmb_gx_label = New System.Windows.Forms.Label()
        Me.cmb_jt = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmb_jt_label = New System.Windows.Forms.Label()
        Me.lbl_EmpName = New System.Windows.Forms.Label()
        Me.cmb_wgzt = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chk_rightBatch = New System.Windows.Forms.CheckBox()
        Me.txtss = New System.Windows.Forms.TextBox()
        Me.FDate2 = New System.Windows.Forms.DateTimePicker()
        Me.FDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.picttop2 = New System.Windows.Forms.Panel()
        Me.Panel_foot2 = New System.Windows.Forms.Panel()
        Me.btn_BatchStart = New System.Windows.Forms.Button()
        Me.btn_delete2 = New System.Windows.Forms.Button()
        Me.Panel_update2 = New System.Windows.Forms.Panel()
        Me.txt_ZTYY = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt_FSeqNo2 = New System.Windows.Forms.TextBox()
        Me.Label_FSeqNo2 = New System.Windows.Forms.Label()
        Me.txt_FSubGroup2 = New System.Windows.Forms.TextBox()
        Me.txt_FEntryText32 = New System.Windows.Forms.TextBox()
        Me.Label_FSubGroup2 = New System.Windows.Forms.Label()
        Me.lbl_FQtyDD2 = New System.Windows.Forms.Label()
        Me.Label_FEntryText32 = New System.Windows.Forms.Label()
        Me.lbl_FGXName2 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_FGXCode2 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txt_FJTNumber2 = New System.Windows.Forms.TextBox()
        Me.Label_FJTNumber2 = New System.Windows.Forms.Label()
        Me.btn_update2 = New System.Windows.Forms.Button()
        Me.txt_FNote2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtscan2 = New System.Windows.Forms.TextBox()
        Me.vsContent2 = New AxFPUSpreadADO.AxfpSpread()
        Me.picttop3 = New System.Windows.Forms.Panel()
        Me.Panel_foot3 = New System.Windows.Forms.Panel()
        Me.btn_BatchSubmitMX = New System.Windows.Forms.Button()
        Me.btn_NextBatchStart = New System.Windows.Forms.Button()
        Me.btn_delete3 = New System.Windows.Forms.Button()
        Me.Panel_update3 = New System.Windows.Forms.Panel()
        Me.txt_FBLYYTZ3 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txt_FQtyBLPTZ3 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_FSeqNo3 = New System.Windows.Forms.TextBox()
        Me.Label_FSeqNo3 = New System.Windows.Forms.Label()
        Me.txt_FEntryText43 = New System.Windows.Forms.TextBox()
        Me.Label_FEntryText43 = New System.Windows.Forms.Label()
        Me.txt_FSubGroup3 = New System.Windows.Forms.TextBox()
        Me.Label_FSubGroup3 = New System.Windows.Forms.Label()
        Me.txt_FEntryText33 = New System.Windows.Forms.TextBox()
        Me.Label_FEntryText33 = New System.Windows.Forms.Label()
        Me.txt_FEntryNum13 = New System.Windows.Forms.TextBox()
        Me.Label_FEntryNum13 = New System.Windows.Forms.Label()
        Me.txt_FJSR3 = New System.Windows.Forms.TextBox()
        Me.Label_FJSR3 = New System.Windows.Forms.Label()
        Me.lbl_FQtyDD3 = New System.Windows.Forms.Label()
        Me.btn_print3 = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.lbl_FGXName3 = New System.Windows.Forms.Label()
        Me.txt_FGXCode3 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btn_update3 = New System.Windows.Forms.Button()
        Me.txt_FNote3 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_FJTNumber3 = New System.Windows.Forms.TextBox()
        Me.Label_FJTNumber3 = New System.Windows.Forms.Label()
        Me.txt_FBLYY3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_FQtyBLP3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_FQtyLP3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtscan3 = New System.Windows.Forms.TextBox()
        Me.vsContent3 = New AxFPUSpreadADO.AxfpSpread()
        Me.Timer_pause = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnurefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexport = New System.Windows.Forms.ToolStripButton()
        Me.mnuimport = New System.Windows.Forms.ToolStripButton()
        Me.mnulistset = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnugridset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuprintset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnunoteset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunote = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSecondDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNextGXShowPrevCompleted = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnurepairMxRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReCalMxHour = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenBill2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexit = New System.Windows.Forms.ToolStripButton()
        Me.picttop.SuspendLayout()
        Me.Panel_foot.SuspendLayout()
        Me.Panel_update.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_JS.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Panel_timeMode.SuspendLayout()
        Me.Panel_AutoPause.SuspendLayout()
        CType(Me.PictureBox_time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel_dateRight.SuspendLayout()
        Me.picttop2.SuspendLayout()
        Me.Panel_foot2.SuspendLayout()
        Me.Panel_update2.SuspendLayout()
        CType(Me.vsContent2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picttop3.SuspendLayout()
        Me.Panel_foot3.SuspendLayout()
        Me.Panel_update3.SuspendLayout()
        CType(Me.vsContent3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_FMinuteYC
        '
        Me.txt_FMinuteYC.Location = New System.Drawing.Point(80, 65)
        Me.txt_FMinuteYC.Name = "txt_FMinuteYC"
        Me.txt_FMinuteYC.Size = New System.Drawing.Size(15, 26)
        Me.txt_FMinuteYC.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txt_FMinuteYC, "分钟")
        Me.txt_FMinuteYC.Visible = False
        '
        'txt_FMinuteYC2
        '
        Me.txt_FMinuteYC2.Location = New System.Drawing.Point(85, 98)
        Me.txt_FMinuteYC2.Name = "txt_FMinuteYC2"
        Me.txt_FMinuteYC2.Size = New System.Drawing.Size(15, 26)
        Me.txt_FMinuteYC2.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txt_FMinuteYC2, "分钟")
        Me.txt_FMinuteYC2.Visible = False
        '
        'txt_FMinuteYC3
        '
        Me.txt_FMinuteYC3.Location = New System.Drawing.Point(80, 125)
        Me.txt_FMinuteYC3.Name = "txt_FMinuteYC3"
        Me.txt_FMinuteYC3.Size = New System.Drawing.Size(80, 26)
        Me.txt_FMinuteYC3.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txt_FMinuteYC3, "分钟")
        '
        'txt_FJJR
        '
        Me.txt_FJJR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FJJR.Location = New System.Drawing.Point(470, 34)
        Me.txt_FJJR.Name = "txt_FJJR"
        Me.txt_FJJR.Size = New System.Drawing.Size(21, 26)
        Me.txt_FJJR.TabIndex = 49
        Me.ToolTip1.SetToolTip(Me.txt_FJJR, "分钟")
        Me.txt_FJJR.Visible = False
        '
        'picttop
        '
        Me.picttop.BackColor = System.Drawing.SystemColors.Control
        Me.picttop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop.Controls.Add(Me.Panel_foot)
        Me.picttop.Controls.Add(Me.Panel_update)
        Me.picttop.Controls.Add(Me.Label9)
        Me.picttop.Controls.Add(Me.txtscan)
        Me.picttop.Controls.Add(Me.vsContent)
        Me.picttop.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop.Location = New System.Drawing.Point(16, 211)
        Me.picttop.Name = "picttop"
        Me.picttop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop.Size = New System.Drawing.Size(499, 437)
        Me.picttop.TabIndex = 0
        Me.picttop.TabStop = True
        '
        'Panel_foot
        '
        Me.Panel_foot.Controls.Add(Me.btn_BatchCompleted)
        Me.Panel_foot.Controls.Add(Me.btn_BatchPause)
        Me.Panel_foot.Controls.Add(Me.btn_delete)
        Me.Panel_foot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot.Location = New System.Drawing.Point(0, 405)
        Me.Panel_foot.Name = "Panel_foot"
        Me.Panel_foot.Size = New System.Drawing.Size(497, 30)
        Me.Panel_foot.TabIndex = 37
        '
        'btn_BatchCompleted
        '
        Me.btn_BatchCompleted.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_BatchCompleted.Location = New System.Drawing.Point(408, 0)
        Me.btn_BatchCompleted.Name = "btn_BatchCompleted"
        Me.btn_BatchCompleted.Size = New System.Drawing.Size(80, 26)
        Me.btn_BatchCompleted.TabIndex = 22
        Me.btn_BatchCompleted.Text = "批量完工"
        Me.btn_BatchCompleted.UseVisualStyleBackColor = True
        '
        'btn_BatchPause
        '
        Me.btn_BatchPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_BatchPause.Location = New System.Drawing.Point(322, 0)
        Me.btn_BatchPause.Name = "btn_BatchPause"
        Me.btn_BatchPause.Size = New System.Drawing.Size(80, 26)
        Me.btn_BatchPause.TabIndex = 21
        Me.btn_BatchPause.Text = "批量暂停"
        Me.btn_BatchPause.UseVisualStyleBackColor = True
        '
        'btn_delete
        '
        Me.btn_delete.Location = New System.Drawing.Point(7, 0)
        Me.btn_delete.Name = "btn_delete"
        Me.btn_delete.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete.TabIndex = 20
        Me.btn_delete.Text = "删除"
        Me.btn_delete.UseVisualStyleBackColor = True
        '
        'Panel_update
        '
        Me.Panel_update.Controls.Add(Me.Panel2)
        Me.Panel_update.Controls.Add(Me.txt_FJJR)
        Me.Panel_update.Controls.Add(Me.Label_FJJR)
        Me.Panel_update.Controls.Add(Me.txt_FSeqNo)
        Me.Panel_update.Controls.Add(Me.Label_FSeqNo)
        Me.Panel_update.Controls.Add(Me.btn_print)
        Me.Panel_update.Controls.Add(Me.dtp_FEntryDate1)
        Me.Panel_update.Controls.Add(Me.Label_FEntryDate1)
        Me.Panel_update.Controls.Add(Me.btn_BatchUpdate)
        Me.Panel_update.Controls.Add(Me.txt_FQtyJH)
        Me.Panel_update.Controls.Add(Me.Label13)
        Me.Panel_update.Controls.Add(Me.txt_FSubGroup1)
        Me.Panel_update.Controls.Add(Me.txt_FEntryText31)
        Me.Panel_update.Controls.Add(Me.Label_FSubGroup1)
        Me.Panel_update.Controls.Add(Me.lbl_FQtyDD)
        Me.Panel_update.Controls.Add(Me.Label_FEntryText31)
        Me.Panel_update.Controls.Add(Me.Label24)
        Me.Panel_update.Controls.Add(Me.lbl_FGXName)
        Me.Panel_update.Controls.Add(Me.txt_FGXCode)
        Me.Panel_update.Controls.Add(Me.Label19)
        Me.Panel_update.Controls.Add(Me.txt_FJTNumber)
        Me.Panel_update.Controls.Add(Me.Label_FJTNumber)
        Me.Panel_update.Controls.Add(Me.btn_update)
        Me.Panel_update.Controls.Add(Me.txt_FNote)
        Me.Panel_update.Controls.Add(Me.Label20)
        Me.Panel_update.Controls.Add(Me.txt_FMinuteYC)
        Me.Panel_update.Controls.Add(Me.Label21)
        Me.Panel_update.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_update.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel_update.Location = New System.Drawing.Point(0, 72)
        Me.Panel_update.Name = "Panel_update"
        Me.Panel_update.Size = New System.Drawing.Size(497, 124)
        Me.Panel_update.TabIndex = 36
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdo_pg)
        Me.Panel2.Controls.Add(Me.rdo_qd)
        Me.Panel2.Location = New System.Drawing.Point(122, 91)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(124, 28)
        Me.Panel2.TabIndex = 60
        '
        'rdo_pg
        '
        Me.rdo_pg.AutoSize = True
        Me.rdo_pg.Location = New System.Drawing.Point(61, 5)
        Me.rdo_pg.Name = "rdo_pg"
        Me.rdo_pg.Size = New System.Drawing.Size(58, 20)
        Me.rdo_pg.TabIndex = 50
        Me.rdo_pg.Text = "派工"
        Me.rdo_pg.UseVisualStyleBackColor = True
        '
        'rdo_qd
        '
        Me.rdo_qd.AutoSize = True
        Me.rdo_qd.Checked = True
        Me.rdo_qd.Location = New System.Drawing.Point(5, 5)
        Me.rdo_qd.Name = "rdo_qd"
        Me.rdo_qd.Size = New System.Drawing.Size(58, 20)
        Me.rdo_qd.TabIndex = 49
        Me.rdo_qd.TabStop = True
        Me.rdo_qd.Text = "启动"
        Me.rdo_qd.UseVisualStyleBackColor = True
        '
        'Label_FJJR
        '
        Me.Label_FJJR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FJJR.AutoSize = True
        Me.Label_FJJR.Location = New System.Drawing.Point(418, 39)
        Me.Label_FJJR.Name = "Label_FJJR"
        Me.Label_FJJR.Size = New System.Drawing.Size(56, 16)
        Me.Label_FJJR.TabIndex = 48
        Me.Label_FJJR.Text = "交接："
        Me.Label_FJJR.Visible = False
        '
        'txt_FSeqNo
        '
        Me.txt_FSeqNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSeqNo.Location = New System.Drawing.Point(274, 4)
        Me.txt_FSeqNo.Name = "txt_FSeqNo"
        Me.txt_FSeqNo.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSeqNo.TabIndex = 47
        '
        'Label_FSeqNo
        '
        Me.Label_FSeqNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSeqNo.AutoSize = True
        Me.Label_FSeqNo.Location = New System.Drawing.Point(239, 9)
        Me.Label_FSeqNo.Name = "Label_FSeqNo"
        Me.Label_FSeqNo.Size = New System.Drawing.Size(40, 16)
        Me.Label_FSeqNo.TabIndex = 46
        Me.Label_FSeqNo.Text = "序："
        '
        'btn_print
        '
        Me.btn_print.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_print.Location = New System.Drawing.Point(330, 93)
        Me.btn_print.Name = "btn_print"
        Me.btn_print.Size = New System.Drawing.Size(80, 26)
        Me.btn_print.TabIndex = 45
        Me.btn_print.Text = "委外打印"
        Me.btn_print.UseVisualStyleBackColor = True
        '
        'dtp_FEntryDate1
        '
        Me.dtp_FEntryDate1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtp_FEntryDate1.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.dtp_FEntryDate1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtp_FEntryDate1.Location = New System.Drawing.Point(235, 34)
        Me.dtp_FEntryDate1.Name = "dtp_FEntryDate1"
        Me.dtp_FEntryDate1.Size = New System.Drawing.Size(177, 26)
        Me.dtp_FEntryDate1.TabIndex = 44
        Me.dtp_FEntryDate1.Visible = False
        '
        'Label_FEntryDate1
        '
        Me.Label_FEntryDate1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryDate1.AutoSize = True
        Me.Label_FEntryDate1.Location = New System.Drawing.Point(197, 39)
        Me.Label_FEntryDate1.Name = "Label_FEntryDate1"
        Me.Label_FEntryDate1.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryDate1.TabIndex = 43
        Me.Label_FEntryDate1.Text = "时1："
        Me.Label_FEntryDate1.Visible = False
        '
        'btn_BatchUpdate
        '
        Me.btn_BatchUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_BatchUpdate.Location = New System.Drawing.Point(247, 93)
        Me.btn_BatchUpdate.Name = "btn_BatchUpdate"
        Me.btn_BatchUpdate.Size = New System.Drawing.Size(80, 26)
        Me.btn_BatchUpdate.TabIndex = 42
        Me.btn_BatchUpdate.Text = "组更新"
        Me.btn_BatchUpdate.UseVisualStyleBackColor = True
        Me.btn_BatchUpdate.Visible = False
        '
        'txt_FQtyJH
        '
        Me.txt_FQtyJH.Location = New System.Drawing.Point(80, 35)
        Me.txt_FQtyJH.Name = "txt_FQtyJH"
        Me.txt_FQtyJH.Size = New System.Drawing.Size(80, 26)
        Me.txt_FQtyJH.TabIndex = 41
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(5, 40)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 16)
        Me.Label13.TabIndex = 40
        Me.Label13.Text = "启动数量："
        '
        'txt_FSubGroup1
        '
        Me.txt_FSubGroup1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSubGroup1.Location = New System.Drawing.Point(398, 4)
        Me.txt_FSubGroup1.Name = "txt_FSubGroup1"
        Me.txt_FSubGroup1.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSubGroup1.TabIndex = 35
        '
        'txt_FEntryText31
        '
        Me.txt_FEntryText31.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FEntryText31.Location = New System.Drawing.Point(470, 4)
        Me.txt_FEntryText31.Name = "txt_FEntryText31"
        Me.txt_FEntryText31.Size = New System.Drawing.Size(21, 26)
        Me.txt_FEntryText31.TabIndex = 31
        '
        'Label_FSubGroup1
        '
        Me.Label_FSubGroup1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSubGroup1.AutoSize = True
        Me.Label_FSubGroup1.Location = New System.Drawing.Point(355, 9)
        Me.Label_FSubGroup1.Name = "Label_FSubGroup1"
        Me.Label_FSubGroup1.Size = New System.Drawing.Size(40, 16)
        Me.Label_FSubGroup1.TabIndex = 34
        Me.Label_FSubGroup1.Text = "组："
        '
        'lbl_FQtyDD
        '
        Me.lbl_FQtyDD.AutoSize = True
        Me.lbl_FQtyDD.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FQtyDD.Location = New System.Drawing.Point(79, 98)
        Me.lbl_FQtyDD.Name = "lbl_FQtyDD"
        Me.lbl_FQtyDD.Size = New System.Drawing.Size(16, 16)
        Me.lbl_FQtyDD.TabIndex = 19
        Me.lbl_FQtyDD.Text = "0"
        '
        'Label_FEntryText31
        '
        Me.Label_FEntryText31.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryText31.AutoSize = True
        Me.Label_FEntryText31.Location = New System.Drawing.Point(423, 9)
        Me.Label_FEntryText31.Name = "Label_FEntryText31"
        Me.Label_FEntryText31.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryText31.TabIndex = 30
        Me.Label_FEntryText31.Text = "文3："
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(3, 98)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(88, 16)
        Me.Label24.TabIndex = 18
        Me.Label24.Text = "订单数量："
        '
        'lbl_FGXName
        '
        Me.lbl_FGXName.AutoSize = True
        Me.lbl_FGXName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FGXName.Location = New System.Drawing.Point(162, 9)
        Me.lbl_FGXName.Name = "lbl_FGXName"
        Me.lbl_FGXName.Size = New System.Drawing.Size(72, 16)
        Me.lbl_FGXName.TabIndex = 17
        Me.lbl_FGXName.Text = "工序名称"
        '
        'txt_FGXCode
        '
        Me.txt_FGXCode.Location = New System.Drawing.Point(80, 4)
        Me.txt_FGXCode.Name = "txt_FGXCode"
        Me.txt_FGXCode.Size = New System.Drawing.Size(80, 26)
        Me.txt_FGXCode.TabIndex = 16
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(88, 16)
        Me.Label19.TabIndex = 15
        Me.Label19.Text = "工序代码："
        '
        'txt_FJTNumber
        '
        Me.txt_FJTNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FJTNumber.Location = New System.Drawing.Point(334, 4)
        Me.txt_FJTNumber.Name = "txt_FJTNumber"
        Me.txt_FJTNumber.Size = New System.Drawing.Size(21, 26)
        Me.txt_FJTNumber.TabIndex = 14
        '
        'Label_FJTNumber
        '
        Me.Label_FJTNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FJTNumber.AutoSize = True
        Me.Label_FJTNumber.Location = New System.Drawing.Point(299, 9)
        Me.Label_FJTNumber.Name = "Label_FJTNumber"
        Me.Label_FJTNumber.Size = New System.Drawing.Size(40, 16)
        Me.Label_FJTNumber.TabIndex = 13
        Me.Label_FJTNumber.Text = "机："
        '
        'btn_update
        '
        Me.btn_update.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_update.Location = New System.Drawing.Point(411, 93)
        Me.btn_update.Name = "btn_update"
        Me.btn_update.Size = New System.Drawing.Size(80, 26)
        Me.btn_update.TabIndex = 12
        Me.btn_update.Text = "更新"
        Me.btn_update.UseVisualStyleBackColor = True
        '
        'txt_FNote
        '
        Me.txt_FNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FNote.Location = New System.Drawing.Point(213, 64)
        Me.txt_FNote.Name = "txt_FNote"
        Me.txt_FNote.Size = New System.Drawing.Size(278, 26)
        Me.txt_FNote.TabIndex = 11
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(163, 69)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(56, 16)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "备注："
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(5, 70)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 16)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "异常工时："
        Me.Label21.Visible = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(431, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "启动"
        '
        'txtscan
        '
        Me.txtscan.AcceptsReturn = True
        Me.txtscan.BackColor = System.Drawing.SystemColors.Window
        Me.txtscan.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtscan.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtscan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscan.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtscan.Location = New System.Drawing.Point(0, 0)
        Me.txtscan.MaxLength = 0
        Me.txtscan.Multiline = True
        Me.txtscan.Name = "txtscan"
        Me.txtscan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscan.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtscan.Size = New System.Drawing.Size(497, 72)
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
        'Panel_JS
        '
        Me.Panel_JS.Controls.Add(Me.Label_Js_task)
        Me.Panel_JS.Controls.Add(Me.btn_JsChange)
        Me.Panel_JS.Controls.Add(Me.btn_EmpJsCount)
        Me.Panel_JS.Location = New System.Drawing.Point(16, 175)
        Me.Panel_JS.Name = "Panel_JS"
        Me.Panel_JS.Size = New System.Drawing.Size(497, 26)
        Me.Panel_JS.TabIndex = 38
        Me.Panel_JS.Visible = False
        '
        'btnFixList
        '
        Me.btnFixList.Location = New System.Drawing.Point(537, 23)
        Me.btnFixList.Name = "btnFixList"
        Me.btnFixList.Size = New System.Drawing.Size(123, 26)
        Me.btnFixList.TabIndex = 29
        Me.btnFixList.Text = "维修列表"
        Me.btnFixList.UseVisualStyleBackColor = True
        '
        'Label_Js_task
        '
        Me.Label_Js_task.AutoSize = True
        Me.Label_Js_task.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label_Js_task.Location = New System.Drawing.Point(130, 7)
        Me.Label_Js_task.Name = "Label_Js_task"
        Me.Label_Js_task.Size = New System.Drawing.Size(29, 12)
        Me.Label_Js_task.TabIndex = 28
        Me.Label_Js_task.Text = "任务"
        Me.Label_Js_task.Visible = False
        '
        'btn_JsChange
        '
        Me.btn_JsChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_JsChange.Location = New System.Drawing.Point(409, 0)
        Me.btn_JsChange.Name = "btn_JsChange"
        Me.btn_JsChange.Size = New System.Drawing.Size(80, 26)
        Me.btn_JsChange.TabIndex = 20
        Me.btn_JsChange.Text = "任务转送"
        Me.btn_JsChange.UseVisualStyleBackColor = True
        '
        'btn_EmpJsCount
        '
        Me.btn_EmpJsCount.Location = New System.Drawing.Point(0, 0)
        Me.btn_EmpJsCount.Name = "btn_EmpJsCount"
        Me.btn_EmpJsCount.Size = New System.Drawing.Size(123, 26)
        Me.btn_EmpJsCount.TabIndex = 20
        Me.btn_EmpJsCount.Text = "任务列表(100)"
        Me.btn_EmpJsCount.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.btnFixList)
        Me.Frame1.Controls.Add(Me.cmbDeptMangers)
        Me.Frame1.Controls.Add(Me.Label25)
        Me.Frame1.Controls.Add(Me.Panel_timeMode)
        Me.Frame1.Controls.Add(Me.Panel_AutoPause)
        Me.Frame1.Controls.Add(Me.chkusedate)
        Me.Frame1.Controls.Add(Me.Panel1)
        Me.Frame1.Controls.Add(Me.Panel_dateRight)
        Me.Frame1.Controls.Add(Me.cmb_wgzt)
        Me.Frame1.Controls.Add(Me.Label16)
        Me.Frame1.Controls.Add(Me.chk_rightBatch)
        Me.Frame1.Controls.Add(Me.txtss)
        Me.Frame1.Controls.Add(Me.FDate2)
        Me.Frame1.Controls.Add(Me.FDate1)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Frame1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 48)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1527, 119)
        Me.Frame1.TabIndex = 31
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "数据过滤"
        '
        'cmbDeptMangers
        '
        Me.cmbDeptMangers.FormattingEnabled = True
        Me.cmbDeptMangers.Location = New System.Drawing.Point(487, 86)
        Me.cmbDeptMangers.Name = "cmbDeptMangers"
        Me.cmbDeptMangers.Size = New System.Drawing.Size(121, 24)
        Me.cmbDeptMangers.TabIndex = 60
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(437, 90)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(56, 16)
        Me.Label25.TabIndex = 57
        Me.Label25.Text = "主管："
        '
        'Panel_timeMode
        '
        Me.Panel_timeMode.Controls.Add(Me.radioBtn_timeMode_night)
        Me.Panel_timeMode.Controls.Add(Me.radioBtn_timeMode_day)
        Me.Panel_timeMode.Location = New System.Drawing.Point(804, 83)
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
        'Panel_AutoPause
        '
        Me.Panel_AutoPause.Controls.Add(Me.lbl_workTime)
        Me.Panel_AutoPause.Controls.Add(Me.PictureBox_time)
        Me.Panel_AutoPause.Location = New System.Drawing.Point(703, 83)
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
        Me.PictureBox_time.Image = My.Resources.Resources.time_circle
        Me.PictureBox_time.Location = New System.Drawing.Point(3, 6)
        Me.PictureBox_time.Name = "PictureBox_time"
        Me.PictureBox_time.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox_time.TabIndex = 51
        Me.PictureBox_time.TabStop = False
        '
        'chkusedate
        '
        Me.chkusedate.AutoSize = True
        Me.chkusedate.BackColor = System.Drawing.Color.Transparent
        Me.chkusedate.Checked = True
        Me.chkusedate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkusedate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkusedate.Location = New System.Drawing.Point(401, 26)
        Me.chkusedate.Name = "chkusedate"
        Me.chkusedate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkusedate.Size = New System.Drawing.Size(123, 20)
        Me.chkusedate.TabIndex = 42
        Me.chkusedate.Text = "使用日期过滤"
        Me.chkusedate.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdo_prevGx)
        Me.Panel1.Controls.Add(Me.rdo_nowGx)
        Me.Panel1.Controls.Add(Me.rdo_allGx)
        Me.Panel1.Location = New System.Drawing.Point(951, 83)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(362, 28)
        Me.Panel1.TabIndex = 57
        '
        'rdo_prevGx
        '
        Me.rdo_prevGx.AutoSize = True
        Me.rdo_prevGx.Location = New System.Drawing.Point(193, 4)
        Me.rdo_prevGx.Name = "rdo_prevGx"
        Me.rdo_prevGx.Size = New System.Drawing.Size(154, 20)
        Me.rdo_prevGx.TabIndex = 3
        Me.rdo_prevGx.Text = "仅待启动上个工序"
        Me.rdo_prevGx.UseVisualStyleBackColor = True
        '
        'rdo_nowGx
        '
        Me.rdo_nowGx.AutoSize = True
        Me.rdo_nowGx.Location = New System.Drawing.Point(90, 4)
        Me.rdo_nowGx.Name = "rdo_nowGx"
        Me.rdo_nowGx.Size = New System.Drawing.Size(106, 20)
        Me.rdo_nowGx.TabIndex = 2
        Me.rdo_nowGx.Text = "仅当前工序"
        Me.rdo_nowGx.UseVisualStyleBackColor = True
        '
        'rdo_allGx
        '
        Me.rdo_allGx.AutoSize = True
        Me.rdo_allGx.Checked = True
        Me.rdo_allGx.Location = New System.Drawing.Point(3, 4)
        Me.rdo_allGx.Name = "rdo_allGx"
        Me.rdo_allGx.Size = New System.Drawing.Size(90, 20)
        Me.rdo_allGx.TabIndex = 1
        Me.rdo_allGx.TabStop = True
        Me.rdo_allGx.Text = "不限工序"
        Me.rdo_allGx.UseVisualStyleBackColor = True
        '
        'Panel_dateRight
        '
        Me.Panel_dateRight.Controls.Add(Me.txt_BillNoToGX)
        Me.Panel_dateRight.Controls.Add(Me.Label18)
        Me.Panel_dateRight.Controls.Add(Me.cmb_gx)
        Me.Panel_dateRight.Controls.Add(Me.txtEmpCode)
        Me.Panel_dateRight.Controls.Add(Me.cmb_gx_label)
        Me.Panel_dateRight.Controls.Add(Me.cmb_jt)
        Me.Panel_dateRight.Controls.Add(Me.Label1)
        Me.Panel_dateRight.Controls.Add(Me.cmb_jt_label)
        Me.Panel_dateRight.Controls.Add(Me.lbl_EmpName)
        Me.Panel_dateRight.Location = New System.Drawing.Point(3, 52)
        Me.Panel_dateRight.Name = "Panel_dateRight"
        Me.Panel_dateRight.Size = New System.Drawing.Size(979, 27)
        Me.Panel_dateRight.TabIndex = 56
        '
        'txt_BillNoToGX
        '
        Me.txt_BillNoToGX.AcceptsReturn = True
        Me.txt_BillNoToGX.BackColor = System.Drawing.SystemColors.Window
        Me.txt_BillNoToGX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_BillNoToGX.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txt_BillNoToGX.Location = New System.Drawing.Point(796, 0)
        Me.txt_BillNoToGX.MaxLength = 0
        Me.txt_BillNoToGX.Name = "txt_BillNoToGX"
        Me.txt_BillNoToGX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txt_BillNoToGX.Size = New System.Drawing.Size(139, 26)
        Me.txt_BillNoToGX.TabIndex = 58
        Me.txt_BillNoToGX.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(717, 4)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(88, 16)
        Me.Label18.TabIndex = 57
        Me.Label18.Text = "流程单号："
        Me.Label18.Visible = False
        '
        'cmb_gx
        '
        Me.cmb_gx.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmb_gx.FormattingEnabled = True
        Me.cmb_gx.Location = New System.Drawing.Point(358, 0)
        Me.cmb_gx.Name = "cmb_gx"
        Me.cmb_gx.Size = New System.Drawing.Size(147, 27)
        Me.cmb_gx.TabIndex = 53
        Me.cmb_gx.Visible = False
        '
        'txtEmpCode
        '
        Me.txtEmpCode.AcceptsReturn = True
        Me.txtEmpCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmpCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEmpCode.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtEmpCode.Location = New System.Drawing.Point(83, 0)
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
        Me.cmb_gx_label.Location = New System.Drawing.Point(312, 5)
        Me.cmb_gx_label.Name = "cmb_gx_label"
        Me.cmb_gx_label.Size = New System.Drawing.Size(56, 16)
        Me.cmb_gx_label.TabIndex = 52
        Me.cmb_gx_label.Text = "工序："
        Me.cmb_gx_label.Visible = False
        '
        'cmb_jt
        '
        Me.cmb_jt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_jt.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmb_jt.FormattingEnabled = True
        Me.cmb_jt.Location = New System.Drawing.Point(555, 0)
        Me.cmb_jt.Name = "cmb_jt"
        Me.cmb_jt.Size = New System.Drawing.Size(156, 27)
        Me.cmb_jt.TabIndex = 54
        Me.cmb_jt.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "职员代码："
        '
        'cmb_jt_label
        '
        Me.cmb_jt_label.AutoSize = True
        Me.cmb_jt_label.ForeColor = System.Drawing.SystemColors.Highlight
        Me.cmb_jt_label.Location = New System.Drawing.Point(511, 5)
        Me.cmb_jt_label.Name = "cmb_jt_label"
        Me.cmb_jt_label.Size = New System.Drawing.Size(56, 16)
        Me.cmb_jt_label.TabIndex = 55
        Me.cmb_jt_label.Text = "机台："
        Me.cmb_jt_label.Visible = False
        '
        'lbl_EmpName
        '
        Me.lbl_EmpName.AutoSize = True
        Me.lbl_EmpName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_EmpName.Location = New System.Drawing.Point(224, 5)
        Me.lbl_EmpName.Name = "lbl_EmpName"
        Me.lbl_EmpName.Size = New System.Drawing.Size(72, 16)
        Me.lbl_EmpName.TabIndex = 18
        Me.lbl_EmpName.Text = "职员名称"
        '
        'cmb_wgzt
        '
        Me.cmb_wgzt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_wgzt.FormattingEnabled = True
        Me.cmb_wgzt.Location = New System.Drawing.Point(364, 84)
        Me.cmb_wgzt.Name = "cmb_wgzt"
        Me.cmb_wgzt.Size = New System.Drawing.Size(69, 24)
        Me.cmb_wgzt.TabIndex = 47
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(283, 88)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(88, 16)
        Me.Label16.TabIndex = 46
        Me.Label16.Text = "完工状态："
        '
        'chk_rightBatch
        '
        Me.chk_rightBatch.AutoSize = True
        Me.chk_rightBatch.BackColor = System.Drawing.Color.Transparent
        Me.chk_rightBatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk_rightBatch.Location = New System.Drawing.Point(612, 86)
        Me.chk_rightBatch.Name = "chk_rightBatch"
        Me.chk_rightBatch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk_rightBatch.Size = New System.Drawing.Size(91, 20)
        Me.chk_rightBatch.TabIndex = 45
        Me.chk_rightBatch.Text = "批量操作"
        Me.chk_rightBatch.UseVisualStyleBackColor = False
        Me.chk_rightBatch.Visible = False
        '
        'txtss
        '
        Me.txtss.AcceptsReturn = True
        Me.txtss.BackColor = System.Drawing.SystemColors.Window
        Me.txtss.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtss.Location = New System.Drawing.Point(87, 83)
        Me.txtss.MaxLength = 0
        Me.txtss.Name = "txtss"
        Me.txtss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtss.Size = New System.Drawing.Size(192, 26)
        Me.txtss.TabIndex = 36
        '
        'FDate2
        '
        Me.FDate2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FDate2.Location = New System.Drawing.Point(279, 23)
        Me.FDate2.Name = "FDate2"
        Me.FDate2.Size = New System.Drawing.Size(112, 26)
        Me.FDate2.TabIndex = 32
        '
        'FDate1
        '
        Me.FDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FDate1.Location = New System.Drawing.Point(87, 23)
        Me.FDate1.Name = "FDate1"
        Me.FDate1.Size = New System.Drawing.Size(112, 26)
        Me.FDate1.TabIndex = 33
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(8, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "模糊搜索："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "起始日期："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(205, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "截至日期："
        '
        'picttop2
        '
        Me.picttop2.BackColor = System.Drawing.SystemColors.Control
        Me.picttop2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop2.Controls.Add(Me.Panel_foot2)
        Me.picttop2.Controls.Add(Me.Panel_update2)
        Me.picttop2.Controls.Add(Me.Label11)
        Me.picttop2.Controls.Add(Me.txtscan2)
        Me.picttop2.Controls.Add(Me.vsContent2)
        Me.picttop2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop2.Location = New System.Drawing.Point(537, 211)
        Me.picttop2.Name = "picttop2"
        Me.picttop2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop2.Size = New System.Drawing.Size(499, 437)
        Me.picttop2.TabIndex = 32
        Me.picttop2.TabStop = True
        '
        'Panel_foot2
        '
        Me.Panel_foot2.Controls.Add(Me.btn_BatchStart)
        Me.Panel_foot2.Controls.Add(Me.btn_delete2)
        Me.Panel_foot2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot2.Location = New System.Drawing.Point(0, 405)
        Me.Panel_foot2.Name = "Panel_foot2"
        Me.Panel_foot2.Size = New System.Drawing.Size(497, 30)
        Me.Panel_foot2.TabIndex = 38
        '
        'btn_BatchStart
        '
        Me.btn_BatchStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_BatchStart.Location = New System.Drawing.Point(411, 0)
        Me.btn_BatchStart.Name = "btn_BatchStart"
        Me.btn_BatchStart.Size = New System.Drawing.Size(80, 26)
        Me.btn_BatchStart.TabIndex = 21
        Me.btn_BatchStart.Text = "批量启动"
        Me.btn_BatchStart.UseVisualStyleBackColor = True
        '
        'btn_delete2
        '
        Me.btn_delete2.Location = New System.Drawing.Point(7, 0)
        Me.btn_delete2.Name = "btn_delete2"
        Me.btn_delete2.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete2.TabIndex = 20
        Me.btn_delete2.Text = "删除"
        Me.btn_delete2.UseVisualStyleBackColor = True
        '
        'Panel_update2
        '
        Me.Panel_update2.Controls.Add(Me.txt_ZTYY)
        Me.Panel_update2.Controls.Add(Me.Label17)
        Me.Panel_update2.Controls.Add(Me.txt_FSeqNo2)
        Me.Panel_update2.Controls.Add(Me.Label_FSeqNo2)
        Me.Panel_update2.Controls.Add(Me.txt_FSubGroup2)
        Me.Panel_update2.Controls.Add(Me.txt_FEntryText32)
        Me.Panel_update2.Controls.Add(Me.Label_FSubGroup2)
        Me.Panel_update2.Controls.Add(Me.lbl_FQtyDD2)
        Me.Panel_update2.Controls.Add(Me.Label_FEntryText32)
        Me.Panel_update2.Controls.Add(Me.lbl_FGXName2)
        Me.Panel_update2.Controls.Add(Me.Label26)
        Me.Panel_update2.Controls.Add(Me.txt_FGXCode2)
        Me.Panel_update2.Controls.Add(Me.Label22)
        Me.Panel_update2.Controls.Add(Me.txt_FJTNumber2)
        Me.Panel_update2.Controls.Add(Me.Label_FJTNumber2)
        Me.Panel_update2.Controls.Add(Me.btn_update2)
        Me.Panel_update2.Controls.Add(Me.txt_FNote2)
        Me.Panel_update2.Controls.Add(Me.Label14)
        Me.Panel_update2.Controls.Add(Me.txt_FMinuteYC2)
        Me.Panel_update2.Controls.Add(Me.Label15)
        Me.Panel_update2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_update2.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel_update2.Location = New System.Drawing.Point(0, 72)
        Me.Panel_update2.Name = "Panel_update2"
        Me.Panel_update2.Size = New System.Drawing.Size(497, 148)
        Me.Panel_update2.TabIndex = 36
        '
        'txt_ZTYY
        '
        Me.txt_ZTYY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_ZTYY.Location = New System.Drawing.Point(83, 38)
        Me.txt_ZTYY.Name = "txt_ZTYY"
        Me.txt_ZTYY.Size = New System.Drawing.Size(406, 26)
        Me.txt_ZTYY.TabIndex = 51
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 43)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(88, 16)
        Me.Label17.TabIndex = 50
        Me.Label17.Text = "暂停原因："
        '
        'txt_FSeqNo2
        '
        Me.txt_FSeqNo2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSeqNo2.Location = New System.Drawing.Point(283, 4)
        Me.txt_FSeqNo2.Name = "txt_FSeqNo2"
        Me.txt_FSeqNo2.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSeqNo2.TabIndex = 49
        '
        'Label_FSeqNo2
        '
        Me.Label_FSeqNo2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSeqNo2.AutoSize = True
        Me.Label_FSeqNo2.Location = New System.Drawing.Point(248, 9)
        Me.Label_FSeqNo2.Name = "Label_FSeqNo2"
        Me.Label_FSeqNo2.Size = New System.Drawing.Size(40, 16)
        Me.Label_FSeqNo2.TabIndex = 48
        Me.Label_FSeqNo2.Text = "序："
        '
        'txt_FSubGroup2
        '
        Me.txt_FSubGroup2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSubGroup2.Location = New System.Drawing.Point(401, 4)
        Me.txt_FSubGroup2.Name = "txt_FSubGroup2"
        Me.txt_FSubGroup2.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSubGroup2.TabIndex = 33
        '
        'txt_FEntryText32
        '
        Me.txt_FEntryText32.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FEntryText32.Location = New System.Drawing.Point(471, 4)
        Me.txt_FEntryText32.Name = "txt_FEntryText32"
        Me.txt_FEntryText32.Size = New System.Drawing.Size(21, 26)
        Me.txt_FEntryText32.TabIndex = 31
        '
        'Label_FSubGroup2
        '
        Me.Label_FSubGroup2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSubGroup2.AutoSize = True
        Me.Label_FSubGroup2.Location = New System.Drawing.Point(365, 9)
        Me.Label_FSubGroup2.Name = "Label_FSubGroup2"
        Me.Label_FSubGroup2.Size = New System.Drawing.Size(40, 16)
        Me.Label_FSubGroup2.TabIndex = 32
        Me.Label_FSubGroup2.Text = "组："
        '
        'lbl_FQtyDD2
        '
        Me.lbl_FQtyDD2.AutoSize = True
        Me.lbl_FQtyDD2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FQtyDD2.Location = New System.Drawing.Point(80, 128)
        Me.lbl_FQtyDD2.Name = "lbl_FQtyDD2"
        Me.lbl_FQtyDD2.Size = New System.Drawing.Size(16, 16)
        Me.lbl_FQtyDD2.TabIndex = 21
        Me.lbl_FQtyDD2.Text = "0"
        '
        'Label_FEntryText32
        '
        Me.Label_FEntryText32.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryText32.AutoSize = True
        Me.Label_FEntryText32.Location = New System.Drawing.Point(428, 9)
        Me.Label_FEntryText32.Name = "Label_FEntryText32"
        Me.Label_FEntryText32.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryText32.TabIndex = 30
        Me.Label_FEntryText32.Text = "文3："
        '
        'lbl_FGXName2
        '
        Me.lbl_FGXName2.AutoSize = True
        Me.lbl_FGXName2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FGXName2.Location = New System.Drawing.Point(167, 9)
        Me.lbl_FGXName2.Name = "lbl_FGXName2"
        Me.lbl_FGXName2.Size = New System.Drawing.Size(72, 16)
        Me.lbl_FGXName2.TabIndex = 18
        Me.lbl_FGXName2.Text = "工序名称"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(3, 128)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(88, 16)
        Me.Label26.TabIndex = 20
        Me.Label26.Text = "订单数量："
        '
        'txt_FGXCode2
        '
        Me.txt_FGXCode2.Location = New System.Drawing.Point(85, 4)
        Me.txt_FGXCode2.Name = "txt_FGXCode2"
        Me.txt_FGXCode2.Size = New System.Drawing.Size(80, 26)
        Me.txt_FGXCode2.TabIndex = 18
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(5, 9)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(88, 16)
        Me.Label22.TabIndex = 17
        Me.Label22.Text = "工序代码："
        '
        'txt_FJTNumber2
        '
        Me.txt_FJTNumber2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FJTNumber2.Location = New System.Drawing.Point(339, 4)
        Me.txt_FJTNumber2.Name = "txt_FJTNumber2"
        Me.txt_FJTNumber2.Size = New System.Drawing.Size(21, 26)
        Me.txt_FJTNumber2.TabIndex = 16
        '
        'Label_FJTNumber2
        '
        Me.Label_FJTNumber2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FJTNumber2.AutoSize = True
        Me.Label_FJTNumber2.Location = New System.Drawing.Point(308, 9)
        Me.Label_FJTNumber2.Name = "Label_FJTNumber2"
        Me.Label_FJTNumber2.Size = New System.Drawing.Size(40, 16)
        Me.Label_FJTNumber2.TabIndex = 15
        Me.Label_FJTNumber2.Text = "机："
        '
        'btn_update2
        '
        Me.btn_update2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_update2.Location = New System.Drawing.Point(411, 122)
        Me.btn_update2.Name = "btn_update2"
        Me.btn_update2.Size = New System.Drawing.Size(80, 26)
        Me.btn_update2.TabIndex = 12
        Me.btn_update2.Text = "更新"
        Me.btn_update2.UseVisualStyleBackColor = True
        '
        'txt_FNote2
        '
        Me.txt_FNote2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FNote2.Location = New System.Drawing.Point(83, 69)
        Me.txt_FNote2.Name = "txt_FNote2"
        Me.txt_FNote2.Size = New System.Drawing.Size(406, 26)
        Me.txt_FNote2.TabIndex = 11
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 74)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "备注："
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(5, 103)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "异常工时："
        Me.Label15.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(430, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 16)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "暂停"
        '
        'txtscan2
        '
        Me.txtscan2.AcceptsReturn = True
        Me.txtscan2.BackColor = System.Drawing.SystemColors.Window
        Me.txtscan2.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtscan2.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtscan2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscan2.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtscan2.Location = New System.Drawing.Point(0, 0)
        Me.txtscan2.MaxLength = 0
        Me.txtscan2.Multiline = True
        Me.txtscan2.Name = "txtscan2"
        Me.txtscan2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscan2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtscan2.Size = New System.Drawing.Size(497, 72)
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
        'picttop3
        '
        Me.picttop3.BackColor = System.Drawing.SystemColors.Control
        Me.picttop3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picttop3.Controls.Add(Me.Panel_foot3)
        Me.picttop3.Controls.Add(Me.Panel_update3)
        Me.picttop3.Controls.Add(Me.Label12)
        Me.picttop3.Controls.Add(Me.txtscan3)
        Me.picttop3.Controls.Add(Me.vsContent3)
        Me.picttop3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picttop3.Location = New System.Drawing.Point(1052, 211)
        Me.picttop3.Name = "picttop3"
        Me.picttop3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttop3.Size = New System.Drawing.Size(499, 437)
        Me.picttop3.TabIndex = 33
        Me.picttop3.TabStop = True
        '
        'Panel_foot3
        '
        Me.Panel_foot3.Controls.Add(Me.btn_BatchSubmitMX)
        Me.Panel_foot3.Controls.Add(Me.btn_NextBatchStart)
        Me.Panel_foot3.Controls.Add(Me.btn_delete3)
        Me.Panel_foot3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_foot3.Location = New System.Drawing.Point(0, 405)
        Me.Panel_foot3.Name = "Panel_foot3"
        Me.Panel_foot3.Size = New System.Drawing.Size(497, 30)
        Me.Panel_foot3.TabIndex = 38
        '
        'btn_BatchSubmitMX
        '
        Me.btn_BatchSubmitMX.Location = New System.Drawing.Point(185, 0)
        Me.btn_BatchSubmitMX.Name = "btn_BatchSubmitMX"
        Me.btn_BatchSubmitMX.Size = New System.Drawing.Size(113, 26)
        Me.btn_BatchSubmitMX.TabIndex = 22
        Me.btn_BatchSubmitMX.Text = "批量审批"
        Me.btn_BatchSubmitMX.UseVisualStyleBackColor = True
        Me.btn_BatchSubmitMX.Visible = False
        '
        'btn_NextBatchStart
        '
        Me.btn_NextBatchStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_NextBatchStart.AutoSize = True
        Me.btn_NextBatchStart.Location = New System.Drawing.Point(304, 0)
        Me.btn_NextBatchStart.Name = "btn_NextBatchStart"
        Me.btn_NextBatchStart.Size = New System.Drawing.Size(184, 26)
        Me.btn_NextBatchStart.TabIndex = 22
        Me.btn_NextBatchStart.Text = "从上个工序批量启动"
        Me.btn_NextBatchStart.UseVisualStyleBackColor = True
        Me.btn_NextBatchStart.Visible = False
        '
        'btn_delete3
        '
        Me.btn_delete3.Location = New System.Drawing.Point(7, 0)
        Me.btn_delete3.Name = "btn_delete3"
        Me.btn_delete3.Size = New System.Drawing.Size(80, 26)
        Me.btn_delete3.TabIndex = 20
        Me.btn_delete3.Text = "删除"
        Me.btn_delete3.UseVisualStyleBackColor = True
        '
        'Panel_update3
        '
        Me.Panel_update3.Controls.Add(Me.txt_FBLYYTZ3)
        Me.Panel_update3.Controls.Add(Me.Label28)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyBLPTZ3)
        Me.Panel_update3.Controls.Add(Me.Label29)
        Me.Panel_update3.Controls.Add(Me.txt_FSeqNo3)
        Me.Panel_update3.Controls.Add(Me.Label_FSeqNo3)
        Me.Panel_update3.Controls.Add(Me.txt_FEntryText43)
        Me.Panel_update3.Controls.Add(Me.Label_FEntryText43)
        Me.Panel_update3.Controls.Add(Me.txt_FSubGroup3)
        Me.Panel_update3.Controls.Add(Me.Label_FSubGroup3)
        Me.Panel_update3.Controls.Add(Me.txt_FEntryText33)
        Me.Panel_update3.Controls.Add(Me.Label_FEntryText33)
        Me.Panel_update3.Controls.Add(Me.txt_FEntryNum13)
        Me.Panel_update3.Controls.Add(Me.Label_FEntryNum13)
        Me.Panel_update3.Controls.Add(Me.txt_FJSR3)
        Me.Panel_update3.Controls.Add(Me.Label_FJSR3)
        Me.Panel_update3.Controls.Add(Me.lbl_FQtyDD3)
        Me.Panel_update3.Controls.Add(Me.btn_print3)
        Me.Panel_update3.Controls.Add(Me.Label27)
        Me.Panel_update3.Controls.Add(Me.lbl_FGXName3)
        Me.Panel_update3.Controls.Add(Me.txt_FGXCode3)
        Me.Panel_update3.Controls.Add(Me.Label23)
        Me.Panel_update3.Controls.Add(Me.btn_update3)
        Me.Panel_update3.Controls.Add(Me.txt_FNote3)
        Me.Panel_update3.Controls.Add(Me.Label7)
        Me.Panel_update3.Controls.Add(Me.txt_FMinuteYC3)
        Me.Panel_update3.Controls.Add(Me.Label8)
        Me.Panel_update3.Controls.Add(Me.txt_FJTNumber3)
        Me.Panel_update3.Controls.Add(Me.Label_FJTNumber3)
        Me.Panel_update3.Controls.Add(Me.txt_FBLYY3)
        Me.Panel_update3.Controls.Add(Me.Label6)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyBLP3)
        Me.Panel_update3.Controls.Add(Me.Label5)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyLP3)
        Me.Panel_update3.Controls.Add(Me.Label4)
        Me.Panel_update3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_update3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Panel_update3.Location = New System.Drawing.Point(0, 72)
        Me.Panel_update3.Name = "Panel_update3"
        Me.Panel_update3.Size = New System.Drawing.Size(497, 189)
        Me.Panel_update3.TabIndex = 35
        '
        'txt_FBLYYTZ3
        '
        Me.txt_FBLYYTZ3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FBLYYTZ3.Location = New System.Drawing.Point(249, 94)
        Me.txt_FBLYYTZ3.Name = "txt_FBLYYTZ3"
        Me.txt_FBLYYTZ3.Size = New System.Drawing.Size(242, 26)
        Me.txt_FBLYYTZ3.TabIndex = 55
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(170, 99)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 16)
        Me.Label28.TabIndex = 54
        Me.Label28.Text = "他责原因："
        '
        'txt_FQtyBLPTZ3
        '
        Me.txt_FQtyBLPTZ3.Location = New System.Drawing.Point(81, 94)
        Me.txt_FQtyBLPTZ3.Name = "txt_FQtyBLPTZ3"
        Me.txt_FQtyBLPTZ3.Size = New System.Drawing.Size(80, 26)
        Me.txt_FQtyBLPTZ3.TabIndex = 53
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(3, 99)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(88, 16)
        Me.Label29.TabIndex = 52
        Me.Label29.Text = "他责数量："
        '
        'txt_FSeqNo3
        '
        Me.txt_FSeqNo3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSeqNo3.Location = New System.Drawing.Point(275, 4)
        Me.txt_FSeqNo3.Name = "txt_FSeqNo3"
        Me.txt_FSeqNo3.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSeqNo3.TabIndex = 51
        '
        'Label_FSeqNo3
        '
        Me.Label_FSeqNo3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSeqNo3.AutoSize = True
        Me.Label_FSeqNo3.Location = New System.Drawing.Point(240, 9)
        Me.Label_FSeqNo3.Name = "Label_FSeqNo3"
        Me.Label_FSeqNo3.Size = New System.Drawing.Size(40, 16)
        Me.Label_FSeqNo3.TabIndex = 50
        Me.Label_FSeqNo3.Text = "序："
        '
        'txt_FEntryText43
        '
        Me.txt_FEntryText43.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FEntryText43.Location = New System.Drawing.Point(251, 35)
        Me.txt_FEntryText43.Name = "txt_FEntryText43"
        Me.txt_FEntryText43.Size = New System.Drawing.Size(21, 26)
        Me.txt_FEntryText43.TabIndex = 33
        '
        'Label_FEntryText43
        '
        Me.Label_FEntryText43.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryText43.AutoSize = True
        Me.Label_FEntryText43.Location = New System.Drawing.Point(211, 40)
        Me.Label_FEntryText43.Name = "Label_FEntryText43"
        Me.Label_FEntryText43.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryText43.TabIndex = 32
        Me.Label_FEntryText43.Text = "文4："
        '
        'txt_FSubGroup3
        '
        Me.txt_FSubGroup3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FSubGroup3.Location = New System.Drawing.Point(393, 4)
        Me.txt_FSubGroup3.Name = "txt_FSubGroup3"
        Me.txt_FSubGroup3.Size = New System.Drawing.Size(21, 26)
        Me.txt_FSubGroup3.TabIndex = 31
        '
        'Label_FSubGroup3
        '
        Me.Label_FSubGroup3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FSubGroup3.AutoSize = True
        Me.Label_FSubGroup3.Location = New System.Drawing.Point(354, 9)
        Me.Label_FSubGroup3.Name = "Label_FSubGroup3"
        Me.Label_FSubGroup3.Size = New System.Drawing.Size(32, 16)
        Me.Label_FSubGroup3.TabIndex = 30
        Me.Label_FSubGroup3.Text = "组:"
        '
        'txt_FEntryText33
        '
        Me.txt_FEntryText33.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FEntryText33.Location = New System.Drawing.Point(470, 4)
        Me.txt_FEntryText33.Name = "txt_FEntryText33"
        Me.txt_FEntryText33.Size = New System.Drawing.Size(21, 26)
        Me.txt_FEntryText33.TabIndex = 29
        '
        'Label_FEntryText33
        '
        Me.Label_FEntryText33.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryText33.AutoSize = True
        Me.Label_FEntryText33.Location = New System.Drawing.Point(418, 9)
        Me.Label_FEntryText33.Name = "Label_FEntryText33"
        Me.Label_FEntryText33.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryText33.TabIndex = 28
        Me.Label_FEntryText33.Text = "文3："
        '
        'txt_FEntryNum13
        '
        Me.txt_FEntryNum13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FEntryNum13.Location = New System.Drawing.Point(341, 34)
        Me.txt_FEntryNum13.Name = "txt_FEntryNum13"
        Me.txt_FEntryNum13.Size = New System.Drawing.Size(21, 26)
        Me.txt_FEntryNum13.TabIndex = 27
        '
        'Label_FEntryNum13
        '
        Me.Label_FEntryNum13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FEntryNum13.AutoSize = True
        Me.Label_FEntryNum13.Location = New System.Drawing.Point(301, 39)
        Me.Label_FEntryNum13.Name = "Label_FEntryNum13"
        Me.Label_FEntryNum13.Size = New System.Drawing.Size(48, 16)
        Me.Label_FEntryNum13.TabIndex = 26
        Me.Label_FEntryNum13.Text = "数1："
        '
        'txt_FJSR3
        '
        Me.txt_FJSR3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FJSR3.Location = New System.Drawing.Point(467, 34)
        Me.txt_FJSR3.Name = "txt_FJSR3"
        Me.txt_FJSR3.Size = New System.Drawing.Size(24, 26)
        Me.txt_FJSR3.TabIndex = 25
        '
        'Label_FJSR3
        '
        Me.Label_FJSR3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FJSR3.AutoSize = True
        Me.Label_FJSR3.Location = New System.Drawing.Point(388, 39)
        Me.Label_FJSR3.Name = "Label_FJSR3"
        Me.Label_FJSR3.Size = New System.Drawing.Size(88, 16)
        Me.Label_FJSR3.TabIndex = 24
        Me.Label_FJSR3.Text = "接收职员："
        '
        'lbl_FQtyDD3
        '
        Me.lbl_FQtyDD3.AutoSize = True
        Me.lbl_FQtyDD3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FQtyDD3.Location = New System.Drawing.Point(78, 160)
        Me.lbl_FQtyDD3.Name = "lbl_FQtyDD3"
        Me.lbl_FQtyDD3.Size = New System.Drawing.Size(16, 16)
        Me.lbl_FQtyDD3.TabIndex = 23
        Me.lbl_FQtyDD3.Text = "0"
        '
        'btn_print3
        '
        Me.btn_print3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_print3.Location = New System.Drawing.Point(324, 154)
        Me.btn_print3.Name = "btn_print3"
        Me.btn_print3.Size = New System.Drawing.Size(80, 26)
        Me.btn_print3.TabIndex = 20
        Me.btn_print3.Text = "预览打印"
        Me.btn_print3.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(3, 160)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 16)
        Me.Label27.TabIndex = 22
        Me.Label27.Text = "订单数量："
        '
        'lbl_FGXName3
        '
        Me.lbl_FGXName3.AutoSize = True
        Me.lbl_FGXName3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_FGXName3.Location = New System.Drawing.Point(163, 9)
        Me.lbl_FGXName3.Name = "lbl_FGXName3"
        Me.lbl_FGXName3.Size = New System.Drawing.Size(72, 16)
        Me.lbl_FGXName3.TabIndex = 19
        Me.lbl_FGXName3.Text = "工序名称"
        '
        'txt_FGXCode3
        '
        Me.txt_FGXCode3.Location = New System.Drawing.Point(81, 4)
        Me.txt_FGXCode3.Name = "txt_FGXCode3"
        Me.txt_FGXCode3.Size = New System.Drawing.Size(80, 26)
        Me.txt_FGXCode3.TabIndex = 14
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(4, 9)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(88, 16)
        Me.Label23.TabIndex = 13
        Me.Label23.Text = "工序代码："
        '
        'btn_update3
        '
        Me.btn_update3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_update3.Location = New System.Drawing.Point(411, 154)
        Me.btn_update3.Name = "btn_update3"
        Me.btn_update3.Size = New System.Drawing.Size(80, 26)
        Me.btn_update3.TabIndex = 12
        Me.btn_update3.Text = "更新"
        Me.btn_update3.UseVisualStyleBackColor = True
        '
        'txt_FNote3
        '
        Me.txt_FNote3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FNote3.Location = New System.Drawing.Point(248, 125)
        Me.txt_FNote3.Name = "txt_FNote3"
        Me.txt_FNote3.Size = New System.Drawing.Size(242, 26)
        Me.txt_FNote3.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(200, 130)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "备注："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 130)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "异常工时："
        '
        'txt_FJTNumber3
        '
        Me.txt_FJTNumber3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FJTNumber3.Location = New System.Drawing.Point(333, 4)
        Me.txt_FJTNumber3.Name = "txt_FJTNumber3"
        Me.txt_FJTNumber3.Size = New System.Drawing.Size(21, 26)
        Me.txt_FJTNumber3.TabIndex = 7
        '
        'Label_FJTNumber3
        '
        Me.Label_FJTNumber3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FJTNumber3.AutoSize = True
        Me.Label_FJTNumber3.Location = New System.Drawing.Point(302, 9)
        Me.Label_FJTNumber3.Name = "Label_FJTNumber3"
        Me.Label_FJTNumber3.Size = New System.Drawing.Size(40, 16)
        Me.Label_FJTNumber3.TabIndex = 6
        Me.Label_FJTNumber3.Text = "机："
        '
        'txt_FBLYY3
        '
        Me.txt_FBLYY3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FBLYY3.Location = New System.Drawing.Point(249, 63)
        Me.txt_FBLYY3.Name = "txt_FBLYY3"
        Me.txt_FBLYY3.Size = New System.Drawing.Size(242, 26)
        Me.txt_FBLYY3.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(170, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "不良原因："
        '
        'txt_FQtyBLP3
        '
        Me.txt_FQtyBLP3.Location = New System.Drawing.Point(81, 63)
        Me.txt_FQtyBLP3.Name = "txt_FQtyBLP3"
        Me.txt_FQtyBLP3.Size = New System.Drawing.Size(80, 26)
        Me.txt_FQtyBLP3.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "不良数量："
        '
        'txt_FQtyLP3
        '
        Me.txt_FQtyLP3.Location = New System.Drawing.Point(81, 34)
        Me.txt_FQtyLP3.Name = "txt_FQtyLP3"
        Me.txt_FQtyLP3.Size = New System.Drawing.Size(80, 26)
        Me.txt_FQtyLP3.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "良品数量："
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(432, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 34
        Me.Label12.Text = "完工"
        '
        'txtscan3
        '
        Me.txtscan3.AcceptsReturn = True
        Me.txtscan3.BackColor = System.Drawing.SystemColors.Window
        Me.txtscan3.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtscan3.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtscan3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscan3.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtscan3.Location = New System.Drawing.Point(0, 0)
        Me.txtscan3.MaxLength = 0
        Me.txtscan3.Multiline = True
        Me.txtscan3.Name = "txtscan3"
        Me.txtscan3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscan3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtscan3.Size = New System.Drawing.Size(497, 72)
        Me.txtscan3.TabIndex = 1
        Me.txtscan3.WordWrap = False
        '
        'vsContent3
        '
        Me.vsContent3.Location = New System.Drawing.Point(21, 267)
        Me.vsContent3.Name = "vsContent3"
        Me.vsContent3.Size = New System.Drawing.Size(341, 121)
        Me.vsContent3.TabIndex = 5
        '
        'Timer_pause
        '
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurefresh, Me.ToolStripSeparator4, Me.mnuexport, Me.mnuimport, Me.mnulistset, Me.ToolStripSeparator12, Me.mnuexit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1527, 48)
        Me.ToolStrip1.TabIndex = 39
        Me.ToolStrip1.Text = "主菜单"
        '
        'mnurefresh
        '
        Me.mnurefresh.Image = My.Resources.Resources._05刷新
        Me.mnurefresh.Name = "mnurefresh"
        Me.mnurefresh.Size = New System.Drawing.Size(36, 45)
        Me.mnurefresh.Text = "刷新"
        Me.mnurefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 48)
        '
        'mnuexport
        '
        Me.mnuexport.Image = My.Resources.Resources._12导出
        Me.mnuexport.Name = "mnuexport"
        Me.mnuexport.Size = New System.Drawing.Size(36, 45)
        Me.mnuexport.Text = "导出"
        Me.mnuexport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnuimport
        '
        Me.mnuimport.Image = My.Resources.Resources._12导入
        Me.mnuimport.Name = "mnuimport"
        Me.mnuimport.Size = New System.Drawing.Size(36, 45)
        Me.mnuimport.Text = "导入"
        Me.mnuimport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnulistset
        '
        Me.mnulistset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnugridset, Me.ToolStripSeparator7, Me.mnuprintset, Me.ToolStripSeparator8, Me.mnunoteset, Me.mnunote, Me.mnuPrintSplit, Me.ToolStripSeparator10, Me.mnuSecondDate, Me.mnuNextGXShowPrevCompleted, Me.mnuUpdateRefresh, Me.ToolStripSeparator11, Me.mnurepairMxRow, Me.mnuReCalMxHour, Me.ToolStripMenuItem1, Me.mnuGenBill2})
        Me.mnulistset.Image = My.Resources.Resources._08属性
        Me.mnulistset.Name = "mnulistset"
        Me.mnulistset.Size = New System.Drawing.Size(45, 45)
        Me.mnulistset.Text = "设置"
        Me.mnulistset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnugridset
        '
        Me.mnugridset.Image = My.Resources.Resources._10设置
        Me.mnugridset.Name = "mnugridset"
        Me.mnugridset.Size = New System.Drawing.Size(208, 22)
        Me.mnugridset.Text = "表格设置"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(205, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'mnuprintset
        '
        Me.mnuprintset.Name = "mnuprintset"
        Me.mnuprintset.Size = New System.Drawing.Size(208, 22)
        Me.mnuprintset.Text = "打印设置"
        Me.mnuprintset.Visible = False
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(205, 6)
        '
        'mnunoteset
        '
        Me.mnunoteset.Name = "mnunoteset"
        Me.mnunoteset.Size = New System.Drawing.Size(208, 22)
        Me.mnunoteset.Text = "套打设置"
        '
        'mnunote
        '
        Me.mnunote.Name = "mnunote"
        Me.mnunote.Size = New System.Drawing.Size(208, 22)
        Me.mnunote.Text = "套打预览"
        '
        'mnuPrintSplit
        '
        Me.mnuPrintSplit.Name = "mnuPrintSplit"
        Me.mnuPrintSplit.Size = New System.Drawing.Size(208, 22)
        Me.mnuPrintSplit.Text = "按良品拆分打印"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(205, 6)
        '
        'mnuSecondDate
        '
        Me.mnuSecondDate.Name = "mnuSecondDate"
        Me.mnuSecondDate.Size = New System.Drawing.Size(208, 22)
        Me.mnuSecondDate.Text = "精确时间搜索"
        '
        'mnuNextGXShowPrevCompleted
        '
        Me.mnuNextGXShowPrevCompleted.Name = "mnuNextGXShowPrevCompleted"
        Me.mnuNextGXShowPrevCompleted.Size = New System.Drawing.Size(208, 22)
        Me.mnuNextGXShowPrevCompleted.Text = "查看上个工序的完工信息"
        '
        'mnuUpdateRefresh
        '
        Me.mnuUpdateRefresh.Name = "mnuUpdateRefresh"
        Me.mnuUpdateRefresh.Size = New System.Drawing.Size(208, 22)
        Me.mnuUpdateRefresh.Text = "更新后刷新表格"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(205, 6)
        '
        'mnurepairMxRow
        '
        Me.mnurepairMxRow.Image = My.Resources.Resources._32恢复
        Me.mnurepairMxRow.Name = "mnurepairMxRow"
        Me.mnurepairMxRow.Size = New System.Drawing.Size(208, 22)
        Me.mnurepairMxRow.Text = "修复完工数据"
        Me.mnurepairMxRow.Visible = False
        '
        'mnuReCalMxHour
        '
        Me.mnuReCalMxHour.Image = My.Resources.Resources._07重算
        Me.mnuReCalMxHour.Name = "mnuReCalMxHour"
        Me.mnuReCalMxHour.Size = New System.Drawing.Size(208, 22)
        Me.mnuReCalMxHour.Text = "重算已完工工时"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(205, 6)
        '
        'mnuGenBill2
        '
        Me.mnuGenBill2.Name = "mnuGenBill2"
        Me.mnuGenBill2.Size = New System.Drawing.Size(208, 22)
        Me.mnuGenBill2.Text = "生成产品入库"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 48)
        '
        'mnuexit
        '
        Me.mnuexit.Image = My.Resources.Resources._99退出
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(36, 45)
        Me.mnuexit.Text = "退出"
        Me.mnuexit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'frmBillJXCEntryDTZT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1527, 672)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.picttop3)
        Me.Controls.Add(Me.picttop2)
        Me.Controls.Add(Me.picttop)
        Me.Controls.Add(Me.Panel_JS)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 30)
        Me.MinimizeBox = False
        Me.Name = "frmBillJXCEntryDTZT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工序扫码过程表（计时）"
        Me.picttop.ResumeLayout(False)
        Me.picttop.PerformLayout()
        Me.Panel_foot.ResumeLayout(False)
        Me.Panel_update.ResumeLayout(False)
        Me.Panel_update.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_JS.ResumeLayout(False)
        Me.Panel_JS.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Panel_timeMode.ResumeLayout(False)
        Me.Panel_timeMode.PerformLayout()
        Me.Panel_AutoPause.ResumeLayout(False)
        Me.Panel_AutoPause.PerformLayout()
        CType(Me.PictureBox_time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel_dateRight.ResumeLayout(False)
        Me.Panel_dateRight.PerformLayout()
        Me.picttop2.ResumeLayout(False)
        Me.picttop2.PerformLayout()
        Me.Panel_foot2.ResumeLayout(False)
        Me.Panel_update2.ResumeLayout(False)
        Me.Panel_update2.PerformLayout()
        CType(Me.vsContent2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picttop3.ResumeLayout(False)
        Me.picttop3.PerformLayout()
        Me.Panel_foot3.ResumeLayout(False)
        Me.Panel_foot3.PerformLayout()
        Me.Panel_update3.ResumeLayout(False)
        Me.Panel_update3.PerformLayout()
        CType(Me.vsContent3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
