<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillJXCEntryDTJJ
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicTop = New System.Windows.Forms.GroupBox()
        Me.Panel_dateRight = New System.Windows.Forms.Panel()
        Me.txtEmpCode = New System.Windows.Forms.TextBox()
        Me.chkusedate = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_EmpName = New System.Windows.Forms.Label()
        Me.txtss = New System.Windows.Forms.TextBox()
        Me.FDate2 = New System.Windows.Forms.DateTimePicker()
        Me.FDate1 = New System.Windows.Forms.DateTimePicker()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel_update3 = New System.Windows.Forms.Panel()
        Me.btn_update = New System.Windows.Forms.Button()
        Me.txt_FNote = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txt_FBLYY = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_FQtyBLP = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_FQtyLP = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnurefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexport = New System.Windows.Forms.ToolStripButton()
        Me.mnuimport = New System.Windows.Forms.ToolStripButton()
        Me.mnulistset = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnugridset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnunoteset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunote = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintSplit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUpdateRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexit = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.vsContentNotStart = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btn_start = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.vsContentStarted = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btn_delete = New System.Windows.Forms.Button()
        Me.rdoStartComplete = New System.Windows.Forms.RadioButton()
        Me.rdoStarting = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.vsContent = New AxFPUSpreadADO.AxfpSpread()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl_FBillNo = New System.Windows.Forms.Label()
        Me.PicTop.SuspendLayout()
        Me.Panel_dateRight.SuspendLayout()
        Me.Panel_update3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.vsContentNotStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.vsContentStarted, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'PicTop
        '
        Me.PicTop.Controls.Add(Me.Panel_dateRight)
        Me.PicTop.Controls.Add(Me.txtss)
        Me.PicTop.Controls.Add(Me.FDate2)
        Me.PicTop.Controls.Add(Me.FDate1)
        Me.PicTop.Controls.Add(Me.Label10)
        Me.PicTop.Controls.Add(Me.Label3)
        Me.PicTop.Controls.Add(Me.Label2)
        Me.PicTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicTop.Location = New System.Drawing.Point(0, 48)
        Me.PicTop.Name = "PicTop"
        Me.PicTop.Size = New System.Drawing.Size(989, 83)
        Me.PicTop.TabIndex = 31
        Me.PicTop.TabStop = False
        Me.PicTop.Text = "数据过滤"
        '
        'Panel_dateRight
        '
        Me.Panel_dateRight.Controls.Add(Me.txtEmpCode)
        Me.Panel_dateRight.Controls.Add(Me.chkusedate)
        Me.Panel_dateRight.Controls.Add(Me.Label1)
        Me.Panel_dateRight.Controls.Add(Me.lbl_EmpName)
        Me.Panel_dateRight.Location = New System.Drawing.Point(389, 22)
        Me.Panel_dateRight.Name = "Panel_dateRight"
        Me.Panel_dateRight.Size = New System.Drawing.Size(533, 24)
        Me.Panel_dateRight.TabIndex = 56
        '
        'txtEmpCode
        '
        Me.txtEmpCode.AcceptsReturn = True
        Me.txtEmpCode.ImeMode = System.Windows.Forms.ImeMode.Close
        Me.txtEmpCode.Location = New System.Drawing.Point(217, 1)
        Me.txtEmpCode.Name = "txtEmpCode"
        Me.txtEmpCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEmpCode.Size = New System.Drawing.Size(162, 23)
        Me.txtEmpCode.TabIndex = 44
        '
        'chkusedate
        '
        Me.chkusedate.AutoSize = True
        Me.chkusedate.BackColor = System.Drawing.Color.Transparent
        Me.chkusedate.Checked = True
        Me.chkusedate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkusedate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkusedate.Location = New System.Drawing.Point(4, 4)
        Me.chkusedate.Name = "chkusedate"
        Me.chkusedate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkusedate.Size = New System.Drawing.Size(110, 18)
        Me.chkusedate.TabIndex = 42
        Me.chkusedate.Text = "使用日期过滤"
        Me.chkusedate.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(141, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(77, 14)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "职员代码："
        '
        'lbl_EmpName
        '
        Me.lbl_EmpName.AutoSize = True
        Me.lbl_EmpName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_EmpName.Location = New System.Drawing.Point(385, 5)
        Me.lbl_EmpName.Name = "lbl_EmpName"
        Me.lbl_EmpName.Size = New System.Drawing.Size(63, 14)
        Me.lbl_EmpName.TabIndex = 18
        Me.lbl_EmpName.Text = "职员名称"
        '
        'txtss
        '
        Me.txtss.AcceptsReturn = True
        Me.txtss.Location = New System.Drawing.Point(81, 52)
        Me.txtss.Margin = New System.Windows.Forms.Padding(4)
        Me.txtss.Name = "txtss"
        Me.txtss.Size = New System.Drawing.Size(224, 23)
        Me.txtss.TabIndex = 36
        '
        'FDate2
        '
        Me.FDate2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FDate2.Location = New System.Drawing.Point(248, 22)
        Me.FDate2.Margin = New System.Windows.Forms.Padding(4)
        Me.FDate2.Name = "FDate2"
        Me.FDate2.Size = New System.Drawing.Size(130, 23)
        Me.FDate2.TabIndex = 32
        '
        'FDate1
        '
        Me.FDate1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FDate1.Location = New System.Drawing.Point(81, 22)
        Me.FDate1.Margin = New System.Windows.Forms.Padding(4)
        Me.FDate1.Name = "FDate1"
        Me.FDate1.Size = New System.Drawing.Size(130, 23)
        Me.FDate1.TabIndex = 33
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 57)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 14)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "模糊搜索："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 14)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "起始日期："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(217, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(21, 14)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "至"
        '
        'Panel_update3
        '
        Me.Panel_update3.Controls.Add(Me.btn_update)
        Me.Panel_update3.Controls.Add(Me.txt_FNote)
        Me.Panel_update3.Controls.Add(Me.Label7)
        Me.Panel_update3.Controls.Add(Me.txt_FBLYY)
        Me.Panel_update3.Controls.Add(Me.Label6)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyBLP)
        Me.Panel_update3.Controls.Add(Me.Label5)
        Me.Panel_update3.Controls.Add(Me.txt_FQtyLP)
        Me.Panel_update3.Controls.Add(Me.Label4)
        Me.Panel_update3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_update3.Location = New System.Drawing.Point(2, 216)
        Me.Panel_update3.Name = "Panel_update3"
        Me.Panel_update3.Size = New System.Drawing.Size(512, 96)
        Me.Panel_update3.TabIndex = 35
        '
        'btn_update
        '
        Me.btn_update.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_update.Location = New System.Drawing.Point(418, 66)
        Me.btn_update.Name = "btn_update"
        Me.btn_update.Size = New System.Drawing.Size(91, 25)
        Me.btn_update.TabIndex = 12
        Me.btn_update.Text = "↓ 完工"
        Me.btn_update.UseVisualStyleBackColor = True
        '
        'txt_FNote
        '
        Me.txt_FNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FNote.Location = New System.Drawing.Point(83, 67)
        Me.txt_FNote.Name = "txt_FNote"
        Me.txt_FNote.Size = New System.Drawing.Size(273, 23)
        Me.txt_FNote.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(39, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 14)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "备注："
        '
        'txt_FBLYY
        '
        Me.txt_FBLYY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_FBLYY.Location = New System.Drawing.Point(83, 37)
        Me.txt_FBLYY.Name = "txt_FBLYY"
        Me.txt_FBLYY.Size = New System.Drawing.Size(273, 23)
        Me.txt_FBLYY.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "不良原因："
        '
        'txt_FQtyBLP
        '
        Me.txt_FQtyBLP.Location = New System.Drawing.Point(264, 8)
        Me.txt_FQtyBLP.Name = "txt_FQtyBLP"
        Me.txt_FQtyBLP.Size = New System.Drawing.Size(92, 23)
        Me.txt_FQtyBLP.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(193, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 14)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "不良数量："
        '
        'txt_FQtyLP
        '
        Me.txt_FQtyLP.Location = New System.Drawing.Point(83, 8)
        Me.txt_FQtyLP.Name = "txt_FQtyLP"
        Me.txt_FQtyLP.Size = New System.Drawing.Size(92, 23)
        Me.txt_FQtyLP.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 14)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "良品数量："
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurefresh, Me.ToolStripSeparator4, Me.mnuexport, Me.mnuimport, Me.mnulistset, Me.ToolStripSeparator12, Me.mnuexit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(989, 48)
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
        Me.mnuimport.Visible = False
        '
        'mnulistset
        '
        Me.mnulistset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnugridset, Me.ToolStripSeparator7, Me.ToolStripSeparator8, Me.mnunoteset, Me.mnunote, Me.mnuPrintSplit, Me.ToolStripSeparator10, Me.mnuUpdateRefresh})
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
        Me.mnugridset.Size = New System.Drawing.Size(168, 30)
        Me.mnugridset.Text = "表格设置"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(165, 6)
        Me.ToolStripSeparator7.Visible = False
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(165, 6)
        '
        'mnunoteset
        '
        Me.mnunoteset.Name = "mnunoteset"
        Me.mnunoteset.Size = New System.Drawing.Size(168, 30)
        Me.mnunoteset.Text = "套打设置"
        '
        'mnunote
        '
        Me.mnunote.Name = "mnunote"
        Me.mnunote.Size = New System.Drawing.Size(168, 30)
        Me.mnunote.Text = "套打预览"
        '
        'mnuPrintSplit
        '
        Me.mnuPrintSplit.CheckOnClick = True
        Me.mnuPrintSplit.Name = "mnuPrintSplit"
        Me.mnuPrintSplit.Size = New System.Drawing.Size(168, 30)
        Me.mnuPrintSplit.Text = "按良品拆分打印"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(165, 6)
        '
        'mnuUpdateRefresh
        '
        Me.mnuUpdateRefresh.CheckOnClick = True
        Me.mnuUpdateRefresh.Name = "mnuUpdateRefresh"
        Me.mnuUpdateRefresh.Size = New System.Drawing.Size(168, 30)
        Me.mnuUpdateRefresh.Text = "更新后刷新表格"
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
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 131)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.vsContent)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Size = New System.Drawing.Size(989, 467)
        Me.SplitContainer1.SplitterDistance = 314
        Me.SplitContainer1.TabIndex = 40
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.vsContentNotStart)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Panel1.Padding = New System.Windows.Forms.Padding(2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.vsContentStarted)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel_update3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer2.Panel2.Padding = New System.Windows.Forms.Padding(2)
        Me.SplitContainer2.Size = New System.Drawing.Size(989, 314)
        Me.SplitContainer2.SplitterDistance = 469
        Me.SplitContainer2.TabIndex = 0
        '
        'vsContentNotStart
        '
        Me.vsContentNotStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsContentNotStart.Location = New System.Drawing.Point(2, 26)
        Me.vsContentNotStart.Name = "vsContentNotStart"
        Me.vsContentNotStart.Size = New System.Drawing.Size(465, 286)
        Me.vsContentNotStart.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btn_start)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(2, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(465, 24)
        Me.Panel2.TabIndex = 53
        '
        'btn_start
        '
        Me.btn_start.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_start.Location = New System.Drawing.Point(390, 1)
        Me.btn_start.Name = "btn_start"
        Me.btn_start.Size = New System.Drawing.Size(75, 23)
        Me.btn_start.TabIndex = 53
        Me.btn_start.Text = "开始 →"
        Me.btn_start.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 14)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = "我的待开始："
        '
        'vsContentStarted
        '
        Me.vsContentStarted.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsContentStarted.Location = New System.Drawing.Point(2, 26)
        Me.vsContentStarted.Name = "vsContentStarted"
        Me.vsContentStarted.Size = New System.Drawing.Size(512, 190)
        Me.vsContentStarted.TabIndex = 41
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btn_delete)
        Me.Panel1.Controls.Add(Me.rdoStartComplete)
        Me.Panel1.Controls.Add(Me.rdoStarting)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(512, 24)
        Me.Panel1.TabIndex = 53
        '
        'btn_delete
        '
        Me.btn_delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_delete.Location = New System.Drawing.Point(437, 1)
        Me.btn_delete.Name = "btn_delete"
        Me.btn_delete.Size = New System.Drawing.Size(75, 23)
        Me.btn_delete.TabIndex = 54
        Me.btn_delete.Text = "← 删除"
        Me.btn_delete.UseVisualStyleBackColor = True
        '
        'rdoStartComplete
        '
        Me.rdoStartComplete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rdoStartComplete.AutoSize = True
        Me.rdoStartComplete.Location = New System.Drawing.Point(255, 3)
        Me.rdoStartComplete.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoStartComplete.Name = "rdoStartComplete"
        Me.rdoStartComplete.Size = New System.Drawing.Size(67, 18)
        Me.rdoStartComplete.TabIndex = 54
        Me.rdoStartComplete.Text = "已完工"
        Me.rdoStartComplete.UseVisualStyleBackColor = True
        '
        'rdoStarting
        '
        Me.rdoStarting.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rdoStarting.AutoSize = True
        Me.rdoStarting.Checked = True
        Me.rdoStarting.Location = New System.Drawing.Point(185, 3)
        Me.rdoStarting.Margin = New System.Windows.Forms.Padding(4)
        Me.rdoStarting.Name = "rdoStarting"
        Me.rdoStarting.Size = New System.Drawing.Size(67, 18)
        Me.rdoStarting.TabIndex = 53
        Me.rdoStarting.TabStop = True
        Me.rdoStarting.Text = "未完工"
        Me.rdoStarting.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 14)
        Me.Label11.TabIndex = 52
        Me.Label11.Text = "我的已开始："
        '
        'vsContent
        '
        Me.vsContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsContent.Location = New System.Drawing.Point(2, 26)
        Me.vsContent.Name = "vsContent"
        Me.vsContent.Size = New System.Drawing.Size(985, 121)
        Me.vsContent.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lbl_FBillNo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(2, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(985, 24)
        Me.Panel3.TabIndex = 37
        '
        'lbl_FBillNo
        '
        Me.lbl_FBillNo.AutoSize = True
        Me.lbl_FBillNo.Location = New System.Drawing.Point(3, 5)
        Me.lbl_FBillNo.Name = "lbl_FBillNo"
        Me.lbl_FBillNo.Size = New System.Drawing.Size(105, 14)
        Me.lbl_FBillNo.TabIndex = 36
        Me.lbl_FBillNo.Text = "整体进度情况："
        '
        'frmBillJXCEntryDTJJ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(989, 598)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PicTop)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmBillJXCEntryDTJJ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工序扫码过程表（计件）"
        Me.PicTop.ResumeLayout(False)
        Me.PicTop.PerformLayout()
        Me.Panel_dateRight.ResumeLayout(False)
        Me.Panel_dateRight.PerformLayout()
        Me.Panel_update3.ResumeLayout(False)
        Me.Panel_update3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.vsContentNotStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.vsContentStarted, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents chkusedate As System.Windows.Forms.CheckBox
    Private WithEvents txtss As System.Windows.Forms.TextBox
    Friend WithEvents FDate2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents FDate1 As System.Windows.Forms.DateTimePicker
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents PicTop As System.Windows.Forms.GroupBox
    Private WithEvents vsContent As AxFPUSpreadADO.AxfpSpread
    Private WithEvents vsContentNotStart As AxFPUSpreadADO.AxfpSpread
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtEmpCode As System.Windows.Forms.TextBox
    Private WithEvents Panel_update3 As System.Windows.Forms.Panel
    Private WithEvents txt_FNote As System.Windows.Forms.TextBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txt_FBLYY As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents txt_FQtyBLP As System.Windows.Forms.TextBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txt_FQtyLP As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents lbl_EmpName As System.Windows.Forms.Label
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents mnurefresh As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuexport As System.Windows.Forms.ToolStripButton
    Private WithEvents mnuimport As System.Windows.Forms.ToolStripButton
    Private WithEvents mnugridset As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnunoteset As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnunote As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnulistset As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuexit As System.Windows.Forms.ToolStripButton
    Private WithEvents mnuPrintSplit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuUpdateRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Panel_dateRight As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents vsContentStarted As AxFPUSpreadADO.AxfpSpread
    Private WithEvents rdoStarting As System.Windows.Forms.RadioButton
    Private WithEvents btn_update As System.Windows.Forms.Button
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents lbl_FBillNo As System.Windows.Forms.Label
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents btn_start As System.Windows.Forms.Button
    Private WithEvents btn_delete As System.Windows.Forms.Button
    Private WithEvents rdoStartComplete As System.Windows.Forms.RadioButton
End Class
