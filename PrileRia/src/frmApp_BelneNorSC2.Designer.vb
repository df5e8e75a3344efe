<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmApp_BelneNorSC2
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
        Me.cancelbtn = New System.Windows.Forms.Button()
        Me.okbtn = New System.Windows.Forms.Button()
        Me.vsContent = New AxFPUSpreadADO.AxfpSpread()
        Me.txtss = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cancelbtn
        '
        Me.cancelbtn.Location = New System.Drawing.Point(617, 72)
        Me.cancelbtn.Name = "cancelbtn"
        Me.cancelbtn.Size = New System.Drawing.Size(75, 23)
        Me.cancelbtn.TabIndex = 5
        Me.cancelbtn.Text = "关闭"
        Me.cancelbtn.UseVisualStyleBackColor = True
        '
        'okbtn
        '
        Me.okbtn.Location = New System.Drawing.Point(617, 43)
        Me.okbtn.Name = "okbtn"
        Me.okbtn.Size = New System.Drawing.Size(75, 23)
        Me.okbtn.TabIndex = 4
        Me.okbtn.Text = "确定"
        Me.okbtn.UseVisualStyleBackColor = True
        '
        'vsContent
        '
        Me.vsContent.Location = New System.Drawing.Point(12, 41)
        Me.vsContent.Name = "vsContent"
        Me.vsContent.Size = New System.Drawing.Size(589, 340)
        Me.vsContent.TabIndex = 3
        '
        'txtss
        '
        Me.txtss.Location = New System.Drawing.Point(76, 11)
        Me.txtss.Name = "txtss"
        Me.txtss.Size = New System.Drawing.Size(196, 21)
        Me.txtss.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "物料搜索:"
        '
        'frmApp_BelneNorSC2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 393)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtss)
        Me.Controls.Add(Me.cancelbtn)
        Me.Controls.Add(Me.okbtn)
        Me.Controls.Add(Me.vsContent)
        Me.Name = "frmApp_BelneNorSC2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "录入补料信息"
        CType(Me.vsContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cancelbtn As System.Windows.Forms.Button
    Friend WithEvents okbtn As System.Windows.Forms.Button
    Friend WithEvents vsContent As AxFPUSpreadADO.AxfpSpread
    Friend WithEvents txtss As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
