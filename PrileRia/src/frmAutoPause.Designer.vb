<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAutoPause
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
        Me.components = New System.ComponentModel.Container()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox_mode = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_nextTime = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_count = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_endSpan = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox_mode.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 35)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 14)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "距离下班"
        '
        'GroupBox_mode
        '
        Me.GroupBox_mode.Controls.Add(Me.Label1)
        Me.GroupBox_mode.Controls.Add(Me.lbl_nextTime)
        Me.GroupBox_mode.Controls.Add(Me.Label5)
        Me.GroupBox_mode.Controls.Add(Me.lbl_count)
        Me.GroupBox_mode.Controls.Add(Me.Label3)
        Me.GroupBox_mode.Controls.Add(Me.lbl_endSpan)
        Me.GroupBox_mode.Controls.Add(Me.Label12)
        Me.GroupBox_mode.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox_mode.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox_mode.Name = "GroupBox_mode"
        Me.GroupBox_mode.Size = New System.Drawing.Size(299, 216)
        Me.GroupBox_mode.TabIndex = 1
        Me.GroupBox_mode.TabStop = False
        Me.GroupBox_mode.Text = "白班"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 14)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "还有："
        '
        'lbl_nextTime
        '
        Me.lbl_nextTime.AutoSize = True
        Me.lbl_nextTime.Location = New System.Drawing.Point(79, 35)
        Me.lbl_nextTime.Name = "lbl_nextTime"
        Me.lbl_nextTime.Size = New System.Drawing.Size(42, 14)
        Me.lbl_nextTime.TabIndex = 5
        Me.lbl_nextTime.Text = "00:00"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(123, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 14)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "条工序会自动暂停"
        '
        'lbl_count
        '
        Me.lbl_count.Font = New System.Drawing.Font("宋体", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_count.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_count.Location = New System.Drawing.Point(50, 164)
        Me.lbl_count.Name = "lbl_count"
        Me.lbl_count.Size = New System.Drawing.Size(72, 38)
        Me.lbl_count.TabIndex = 3
        Me.lbl_count.Text = "000"
        Me.lbl_count.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 14)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "将有"
        '
        'lbl_endSpan
        '
        Me.lbl_endSpan.AutoSize = True
        Me.lbl_endSpan.Font = New System.Drawing.Font("宋体", 42.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_endSpan.Location = New System.Drawing.Point(23, 69)
        Me.lbl_endSpan.Name = "lbl_endSpan"
        Me.lbl_endSpan.Size = New System.Drawing.Size(248, 56)
        Me.lbl_endSpan.TabIndex = 1
        Me.lbl_endSpan.Text = "00:00:00"
        '
        'Timer1
        '
        '
        'FrmAutoPause
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 243)
        Me.Controls.Add(Me.GroupBox_mode)
        Me.MaximizeBox = False
        Me.Name = "FrmAutoPause"
        Me.Text = "正班下班自动暂停未完成工序"
        Me.GroupBox_mode.ResumeLayout(False)
        Me.GroupBox_mode.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label12 As Label
    Friend WithEvents GroupBox_mode As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents lbl_count As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lbl_endSpan As Label
    Friend WithEvents lbl_nextTime As Label
    Private WithEvents Timer1 As Timer
    Friend WithEvents Label1 As Label
End Class
