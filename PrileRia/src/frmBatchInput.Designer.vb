<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBatchInput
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
        Me.lbl_FEntryDate1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_FNote = New System.Windows.Forms.TextBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.DateTimePicker_FEntryDate1 = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
        '
        'lbl_FEntryDate1
        '
        Me.lbl_FEntryDate1.AutoSize = True
        Me.lbl_FEntryDate1.Location = New System.Drawing.Point(12, 20)
        Me.lbl_FEntryDate1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_FEntryDate1.Name = "lbl_FEntryDate1"
        Me.lbl_FEntryDate1.Size = New System.Drawing.Size(88, 16)
        Me.lbl_FEntryDate1.TabIndex = 1
        Me.lbl_FEntryDate1.Text = "入炉时间："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(44, 53)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "备注："
        '
        'txt_FNote
        '
        Me.txt_FNote.Location = New System.Drawing.Point(97, 49)
        Me.txt_FNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txt_FNote.Multiline = True
        Me.txt_FNote.Name = "txt_FNote"
        Me.txt_FNote.Size = New System.Drawing.Size(214, 92)
        Me.txt_FNote.TabIndex = 3
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(97, 168)
        Me.btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(135, 31)
        Me.btn_OK.TabIndex = 1
        Me.btn_OK.Text = "确定"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'DateTimePicker_FEntryDate1
        '
        Me.DateTimePicker_FEntryDate1.CustomFormat = "yyyy-MM-dd HH:mm:ss"
        Me.DateTimePicker_FEntryDate1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_FEntryDate1.Location = New System.Drawing.Point(97, 15)
        Me.DateTimePicker_FEntryDate1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DateTimePicker_FEntryDate1.Name = "DateTimePicker_FEntryDate1"
        Me.DateTimePicker_FEntryDate1.Size = New System.Drawing.Size(189, 26)
        Me.DateTimePicker_FEntryDate1.TabIndex = 0
        '
        'FrmBatchInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 223)
        Me.Controls.Add(Me.DateTimePicker_FEntryDate1)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.txt_FNote)
        Me.Controls.Add(Me.lbl_FEntryDate1)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBatchInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "信息补充"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_FEntryDate1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txt_FNote As TextBox
    Friend WithEvents DateTimePicker_FEntryDate1 As DateTimePicker
    Private WithEvents btn_OK As Button
End Class
