<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListRpt28002
	Inherits System.Windows.Forms.Form

	'Form 重写 Dispose，以清理组件列表。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Windows 窗体设计器所必需的
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtss As System.Windows.Forms.TextBox
	Public WithEvents cmbsumcol As System.Windows.Forms.ComboBox
	Public WithEvents chkonlysum As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents PicTop As System.Windows.Forms.Panel
    Public WithEvents vsContent As AxFPUSpreadADO.AxfpSpread '工序日报表(28002)
    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicTop = New System.Windows.Forms.Panel()
        Me.txtss = New System.Windows.Forms.TextBox()
        Me.cmbsumcol = New System.Windows.Forms.ComboBox()
        Me.chkonlysum = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vsContent = New AxFPUSpreadADO.AxfpSpread()
        Me.pctFilter1 = New BFO.PctFilter()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnurefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexport = New System.Windows.Forms.ToolStripButton()
        Me.mnulistset = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnugridset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunoteset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnunote = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnupreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuexit = New System.Windows.Forms.ToolStripButton()
        Me.PicTop.SuspendLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicTop
        '
        Me.PicTop.BackColor = System.Drawing.SystemColors.Control
        Me.PicTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicTop.Controls.Add(Me.txtss)
        Me.PicTop.Controls.Add(Me.cmbsumcol)
        Me.PicTop.Controls.Add(Me.chkonlysum)
        Me.PicTop.Controls.Add(Me.Label1)
        Me.PicTop.Controls.Add(Me.Label2)
        Me.PicTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PicTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicTop.Location = New System.Drawing.Point(375, 40)
        Me.PicTop.Name = "PicTop"
        Me.PicTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicTop.Size = New System.Drawing.Size(1106, 41)
        Me.PicTop.TabIndex = 29
        Me.PicTop.TabStop = True
        '
        'txtss
        '
        Me.txtss.AcceptsReturn = True
        Me.txtss.BackColor = System.Drawing.SystemColors.Window
        Me.txtss.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtss.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtss.Location = New System.Drawing.Point(56, 8)
        Me.txtss.MaxLength = 0
        Me.txtss.Name = "txtss"
        Me.txtss.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtss.Size = New System.Drawing.Size(305, 21)
        Me.txtss.TabIndex = 33
        '
        'cmbsumcol
        '
        Me.cmbsumcol.BackColor = System.Drawing.SystemColors.Window
        Me.cmbsumcol.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbsumcol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbsumcol.Location = New System.Drawing.Point(461, 8)
        Me.cmbsumcol.Name = "cmbsumcol"
        Me.cmbsumcol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbsumcol.Size = New System.Drawing.Size(145, 20)
        Me.cmbsumcol.TabIndex = 32
        '
        'chkonlysum
        '
        Me.chkonlysum.AutoSize = True
        Me.chkonlysum.BackColor = System.Drawing.SystemColors.Control
        Me.chkonlysum.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkonlysum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkonlysum.Location = New System.Drawing.Point(613, 10)
        Me.chkonlysum.Name = "chkonlysum"
        Me.chkonlysum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkonlysum.Size = New System.Drawing.Size(84, 16)
        Me.chkonlysum.TabIndex = 31
        Me.chkonlysum.Text = "仅显示汇总"
        Me.chkonlysum.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "搜索："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(381, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "分级汇总列："
        '
        'vsContent
        '
        Me.vsContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsContent.Location = New System.Drawing.Point(375, 81)
        Me.vsContent.Name = "vsContent"
        Me.vsContent.Size = New System.Drawing.Size(1106, 744)
        Me.vsContent.TabIndex = 36
        '
        'pctFilter1
        '
        Me.pctFilter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pctFilter1.HideSep = False
        Me.pctFilter1.Location = New System.Drawing.Point(0, 40)
        Me.pctFilter1.Name = "pctFilter1"
        Me.pctFilter1.Size = New System.Drawing.Size(375, 785)
        Me.pctFilter1.TabIndex = 38
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnurefresh, Me.ToolStripSeparator2, Me.mnuexport, Me.mnulistset, Me.mnupreview, Me.ToolStripSeparator3, Me.mnuexit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1481, 40)
        Me.ToolStrip1.TabIndex = 39
        Me.ToolStrip1.Text = "主菜单"
        '
        'mnurefresh
        '
        Me.mnurefresh.Image = My.Resources.Resources._05刷新
        Me.mnurefresh.Name = "mnurefresh"
        Me.mnurefresh.Size = New System.Drawing.Size(36, 37)
        Me.mnurefresh.Text = "刷新"
        Me.mnurefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 40)
        '
        'mnuexport
        '
        Me.mnuexport.Image = My.Resources.Resources._12导出
        Me.mnuexport.Name = "mnuexport"
        Me.mnuexport.Size = New System.Drawing.Size(36, 37)
        Me.mnuexport.Text = "导出"
        Me.mnuexport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnulistset
        '
        Me.mnulistset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnugridset, Me.mnunoteset, Me.mnunote})
        Me.mnulistset.Image = My.Resources.Resources._08属性
        Me.mnulistset.Name = "mnulistset"
        Me.mnulistset.Size = New System.Drawing.Size(45, 37)
        Me.mnulistset.Text = "设置"
        Me.mnulistset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnugridset
        '
        Me.mnugridset.Image = My.Resources.Resources._10设置
        Me.mnugridset.Name = "mnugridset"
        Me.mnugridset.Size = New System.Drawing.Size(124, 22)
        Me.mnugridset.Text = "表格设置"
        '
        'mnunoteset
        '
        Me.mnunoteset.Name = "mnunoteset"
        Me.mnunoteset.Size = New System.Drawing.Size(124, 22)
        Me.mnunoteset.Text = "套打设置"
        '
        'mnunote
        '
        Me.mnunote.Name = "mnunote"
        Me.mnunote.Size = New System.Drawing.Size(124, 22)
        Me.mnunote.Text = "套打预览"
        '
        'mnupreview
        '
        Me.mnupreview.Image = My.Resources.Resources._21预览
        Me.mnupreview.Name = "mnupreview"
        Me.mnupreview.Size = New System.Drawing.Size(36, 37)
        Me.mnupreview.Text = "预览"
        Me.mnupreview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 40)
        '
        'mnuexit
        '
        Me.mnuexit.Image = My.Resources.Resources._99退出
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(36, 37)
        Me.mnuexit.Text = "退出"
        Me.mnuexit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'frmListRpt28002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1481, 825)
        Me.Controls.Add(Me.vsContent)
        Me.Controls.Add(Me.PicTop)
        Me.Controls.Add(Me.pctFilter1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "frmListRpt28002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工序日报表"
        Me.PicTop.ResumeLayout(False)
        Me.PicTop.PerformLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents pctFilter1 As BFO.PctFilter

    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip

    Private WithEvents mnurefresh As System.Windows.Forms.ToolStripButton

    Private WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    Private WithEvents mnuexport As System.Windows.Forms.ToolStripButton

    Private WithEvents mnugridset As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents mnunoteset As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents mnunote As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents mnulistset As System.Windows.Forms.ToolStripDropDownButton

    Private WithEvents mnupreview As System.Windows.Forms.ToolStripButton

    Private WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

    Private WithEvents mnuexit As System.Windows.Forms.ToolStripButton

End Class
