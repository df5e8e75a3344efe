<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Discharge_PRINETO
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    '注意：以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_bx = New System.Windows.Forms.Label()
        Me.cmb_wg = New System.Windows.Forms.ComboBox()
        Me.txt_wg = New System.Windows.Forms.TextBox()
        Me.lbl_wg = New System.Windows.Forms.Label()
        Me.cmb_cc = New System.Windows.Forms.ComboBox()
        Me.txt_cc = New System.Windows.Forms.TextBox()
        Me.lbl_cc = New System.Windows.Forms.Label()
        Me.cmb_zp = New System.Windows.Forms.ComboBox()
        Me.txt_zp = New System.Windows.Forms.TextBox()
        Me.cmb_bx = New System.Windows.Forms.ComboBox()
        Me.txt_bx = New System.Windows.Forms.TextBox()
        Me.lbl_zp = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbl_bx
        '
        Me.lbl_bx.AutoSize = True
        Me.lbl_bx.Location = New System.Drawing.Point(0, 8)
        Me.lbl_bx.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_bx.Name = "lbl_bx"
        Me.lbl_bx.Size = New System.Drawing.Size(56, 16)
        Me.lbl_bx.TabIndex = 0
        Me.lbl_bx.Text = "变形："
        '
        'cmb_wg
        '
        Me.cmb_wg.FormattingEnabled = True
        Me.cmb_wg.Location = New System.Drawing.Point(331, 36)
        Me.cmb_wg.Margin = New System.Windows.Forms.Padding(4)
        Me.cmb_wg.Name = "cmb_wg"
        Me.cmb_wg.Size = New System.Drawing.Size(70, 24)
        Me.cmb_wg.TabIndex = 11
        '
        'txt_wg
        '
        Me.txt_wg.Location = New System.Drawing.Point(409, 36)
        Me.txt_wg.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_wg.Name = "txt_wg"
        Me.txt_wg.Size = New System.Drawing.Size(150, 26)
        Me.txt_wg.TabIndex = 10
        '
        'lbl_wg
        '
        Me.lbl_wg.AutoSize = True
        Me.lbl_wg.Location = New System.Drawing.Point(287, 40)
        Me.lbl_wg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_wg.Name = "lbl_wg"
        Me.lbl_wg.Size = New System.Drawing.Size(56, 16)
        Me.lbl_wg.TabIndex = 9
        Me.lbl_wg.Text = "外观："
        '
        'cmb_cc
        '
        Me.cmb_cc.FormattingEnabled = True
        Me.cmb_cc.Location = New System.Drawing.Point(47, 36)
        Me.cmb_cc.Margin = New System.Windows.Forms.Padding(4)
        Me.cmb_cc.Name = "cmb_cc"
        Me.cmb_cc.Size = New System.Drawing.Size(70, 24)
        Me.cmb_cc.TabIndex = 8
        '
        'txt_cc
        '
        Me.txt_cc.Location = New System.Drawing.Point(125, 36)
        Me.txt_cc.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_cc.Name = "txt_cc"
        Me.txt_cc.Size = New System.Drawing.Size(150, 26)
        Me.txt_cc.TabIndex = 7
        '
        'lbl_cc
        '
        Me.lbl_cc.AutoSize = True
        Me.lbl_cc.Location = New System.Drawing.Point(0, 40)
        Me.lbl_cc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_cc.Name = "lbl_cc"
        Me.lbl_cc.Size = New System.Drawing.Size(56, 16)
        Me.lbl_cc.TabIndex = 6
        Me.lbl_cc.Text = "尺寸："
        '
        'cmb_zp
        '
        Me.cmb_zp.FormattingEnabled = True
        Me.cmb_zp.Location = New System.Drawing.Point(331, 4)
        Me.cmb_zp.Margin = New System.Windows.Forms.Padding(4)
        Me.cmb_zp.Name = "cmb_zp"
        Me.cmb_zp.Size = New System.Drawing.Size(70, 24)
        Me.cmb_zp.TabIndex = 5
        '
        'txt_zp
        '
        Me.txt_zp.Location = New System.Drawing.Point(409, 4)
        Me.txt_zp.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_zp.Name = "txt_zp"
        Me.txt_zp.Size = New System.Drawing.Size(150, 26)
        Me.txt_zp.TabIndex = 4
        '
        'cmb_bx
        '
        Me.cmb_bx.FormattingEnabled = True
        Me.cmb_bx.Location = New System.Drawing.Point(47, 4)
        Me.cmb_bx.Margin = New System.Windows.Forms.Padding(4)
        Me.cmb_bx.Name = "cmb_bx"
        Me.cmb_bx.Size = New System.Drawing.Size(70, 24)
        Me.cmb_bx.TabIndex = 3
        '
        'txt_bx
        '
        Me.txt_bx.Location = New System.Drawing.Point(125, 4)
        Me.txt_bx.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_bx.Name = "txt_bx"
        Me.txt_bx.Size = New System.Drawing.Size(150, 26)
        Me.txt_bx.TabIndex = 2
        '
        'lbl_zp
        '
        Me.lbl_zp.AutoSize = True
        Me.lbl_zp.Location = New System.Drawing.Point(287, 8)
        Me.lbl_zp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_zp.Name = "lbl_zp"
        Me.lbl_zp.Size = New System.Drawing.Size(56, 16)
        Me.lbl_zp.TabIndex = 1
        Me.lbl_zp.Text = "装配："
        '
        'Discharge_PRINETO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmb_wg)
        Me.Controls.Add(Me.cmb_zp)
        Me.Controls.Add(Me.cmb_cc)
        Me.Controls.Add(Me.cmb_bx)
        Me.Controls.Add(Me.txt_wg)
        Me.Controls.Add(Me.txt_zp)
        Me.Controls.Add(Me.lbl_wg)
        Me.Controls.Add(Me.lbl_bx)
        Me.Controls.Add(Me.lbl_zp)
        Me.Controls.Add(Me.txt_cc)
        Me.Controls.Add(Me.txt_bx)
        Me.Controls.Add(Me.lbl_cc)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Discharge_PRINETO"
        Me.Size = New System.Drawing.Size(564, 64)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_bx As System.Windows.Forms.Label
    Friend WithEvents cmb_wg As System.Windows.Forms.ComboBox
    Friend WithEvents txt_wg As System.Windows.Forms.TextBox
    Friend WithEvents lbl_wg As System.Windows.Forms.Label
    Friend WithEvents cmb_cc As System.Windows.Forms.ComboBox
    Friend WithEvents txt_cc As System.Windows.Forms.TextBox
    Friend WithEvents lbl_cc As System.Windows.Forms.Label
    Friend WithEvents cmb_zp As System.Windows.Forms.ComboBox
    Friend WithEvents txt_zp As System.Windows.Forms.TextBox
    Friend WithEvents cmb_bx As System.Windows.Forms.ComboBox
    Friend WithEvents txt_bx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_zp As System.Windows.Forms.Label

End Class
