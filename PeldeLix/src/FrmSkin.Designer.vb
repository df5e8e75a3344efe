<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSkin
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.vsContent = New System.Windows.Forms.DataGridView()
        Me.pic_Preview = New System.Windows.Forms.PictureBox()
        Me.mnuimport = New System.Windows.Forms.ToolStripButton()
        Me.mnudelete = New System.Windows.Forms.ToolStripButton()
        Me.mnurefresh = New System.Windows.Forms.ToolStripButton()
        Me.mnuexit = New System.Windows.Forms.ToolStripButton()
        Me.mnuStart = New System.Windows.Forms.ToolStripButton()
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Preview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuimport, Me.mnudelete, Me.toolStripSeparator1, Me.mnurefresh, Me.ToolStripSeparator2, Me.mnuStart, Me.mnuCancel, Me.ToolStripSeparator3, Me.mnuexit, Me.ToolStripLabel1})
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(626, 40)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "主菜单"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 40)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 40)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(104, 37)
        Me.ToolStripLabel1.Text = "联系客服获取底图"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 40)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.vsContent)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pic_Preview)
        Me.SplitContainer1.Size = New System.Drawing.Size(626, 474)
        Me.SplitContainer1.SplitterDistance = 162
        Me.SplitContainer1.TabIndex = 9
        '
        'vsContent
        '
        Me.vsContent.AllowUserToAddRows = False
        Me.vsContent.AllowUserToDeleteRows = False
        Me.vsContent.AllowUserToOrderColumns = True
        Me.vsContent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.vsContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsContent.Location = New System.Drawing.Point(0, 0)
        Me.vsContent.Name = "vsContent"
        Me.vsContent.ReadOnly = True
        Me.vsContent.RowTemplate.Height = 23
        Me.vsContent.Size = New System.Drawing.Size(626, 162)
        Me.vsContent.TabIndex = 0
        '
        'pic_Preview
        '
        Me.pic_Preview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pic_Preview.Location = New System.Drawing.Point(0, 0)
        Me.pic_Preview.Name = "pic_Preview"
        Me.pic_Preview.Size = New System.Drawing.Size(626, 308)
        Me.pic_Preview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pic_Preview.TabIndex = 0
        Me.pic_Preview.TabStop = False
        '
        'mnuimport
        '
        Me.mnuimport.Image = My.Resources.Resources._12导入
        Me.mnuimport.Name = "mnuimport"
        Me.mnuimport.Size = New System.Drawing.Size(36, 37)
        Me.mnuimport.Text = "导入"
        Me.mnuimport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnudelete
        '
        Me.mnudelete.Image = My.Resources.Resources._04删除
        Me.mnudelete.Name = "mnudelete"
        Me.mnudelete.Size = New System.Drawing.Size(36, 37)
        Me.mnudelete.Text = "清除"
        Me.mnudelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnurefresh
        '
        Me.mnurefresh.Image = My.Resources.Resources._05刷新
        Me.mnurefresh.Name = "mnurefresh"
        Me.mnurefresh.Size = New System.Drawing.Size(36, 37)
        Me.mnurefresh.Text = "刷新"
        Me.mnurefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnuexit
        '
        Me.mnuexit.Image = My.Resources.Resources._99退出
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(36, 37)
        Me.mnuexit.Text = "退出"
        Me.mnuexit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnuStart
        '
        Me.mnuStart.Image = My.Resources.Resources._16向右
        Me.mnuStart.Name = "mnuStart"
        Me.mnuStart.Size = New System.Drawing.Size(36, 37)
        Me.mnuStart.Text = "生效"
        Me.mnuStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'mnuCancel
        '
        Me.mnuCancel.Image = My.Resources.Resources._06撤销
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(36, 37)
        Me.mnuCancel.Text = "恢复"
        Me.mnuCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 40)
        '
        'FrmSkin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(626, 514)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "FrmSkin"
        Me.Text = "界面定制"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Preview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents mnudelete As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnurefresh As System.Windows.Forms.ToolStripButton
    Private WithEvents mnuexit As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuimport As System.Windows.Forms.ToolStripButton
    Private WithEvents pic_Preview As System.Windows.Forms.PictureBox
    Private WithEvents vsContent As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Private WithEvents mnuStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuCancel As System.Windows.Forms.ToolStripButton
End Class
