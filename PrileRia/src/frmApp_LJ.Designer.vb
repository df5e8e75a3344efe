<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmApp_LJ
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_FBillNo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_Item = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_FQtyTL = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_GXName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbl_FQtyJH = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_FQtyLP = New System.Windows.Forms.Label()
        Me.okbtn = New System.Windows.Forms.Button()
        Me.cancelbtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "工序流程单:"
        '
        'lbl_FBillNo
        '
        Me.lbl_FBillNo.AutoSize = True
        Me.lbl_FBillNo.Location = New System.Drawing.Point(110, 20)
        Me.lbl_FBillNo.Name = "lbl_FBillNo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "产品:"
        '
        'lbl_Item
        '
        Me.lbl_Item.AutoSize = True
        Me.lbl_Item.Location = New System.Drawing.Point(110, 48)
        Me.lbl_Item.Name = "lbl_Item"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "投料数量:"
        '
        'lbl_FQtyTL
        '
        Me.lbl_FQtyTL.AutoSize = True
        Me.lbl_FQtyTL.Location = New System.Drawing.Point(110, 76)
        Me.lbl_FQtyTL.Name = "lbl_FQtyTL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "工序:"
        '
        'lbl_GXName
        '
        Me.lbl_GXName.AutoSize = True
        Me.lbl_GXName.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.lbl_GXName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lbl_GXName.Location = New System.Drawing.Point(110, 114)
        Me.lbl_GXName.Name = "lbl_GXName"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 142)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "计划数量:"
        '
        'lbl_FQtyJH
        '
        Me.lbl_FQtyJH.AutoSize = True
        Me.lbl_FQtyJH.Location = New System.Drawing.Point(110, 142)
        Me.lbl_FQtyJH.Name = "lbl_FQtyJH"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 170)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "已完工数量:"
        '
        'lbl_FQtyLP
        '
        Me.lbl_FQtyLP.AutoSize = True
        Me.lbl_FQtyLP.Location = New System.Drawing.Point(110, 170)
        Me.lbl_FQtyLP.Name = "lbl_FQtyLP"
        '
        'okbtn
        '
        Me.okbtn.Location = New System.Drawing.Point(150, 210)
        Me.okbtn.Name = "okbtn"
        Me.okbtn.Size = New System.Drawing.Size(80, 28)
        Me.okbtn.TabIndex = 0
        Me.okbtn.Text = "确定"
        Me.okbtn.UseVisualStyleBackColor = True
        '
        'cancelbtn
        '
        Me.cancelbtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelbtn.Location = New System.Drawing.Point(240, 210)
        Me.cancelbtn.Name = "cancelbtn"
        Me.cancelbtn.Size = New System.Drawing.Size(80, 28)
        Me.cancelbtn.TabIndex = 1
        Me.cancelbtn.Text = "取消"
        Me.cancelbtn.UseVisualStyleBackColor = True
        '
        'frmApp_LJ
        '
        Me.AcceptButton = Me.okbtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancelbtn
        Me.ClientSize = New System.Drawing.Size(340, 254)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl_FBillNo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbl_Item)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbl_FQtyTL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbl_GXName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbl_FQtyJH)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lbl_FQtyLP)
        Me.Controls.Add(Me.okbtn)
        Me.Controls.Add(Me.cancelbtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmApp_LJ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_FBillNo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl_Item As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbl_FQtyTL As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbl_GXName As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbl_FQtyJH As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl_FQtyLP As System.Windows.Forms.Label
    Friend WithEvents okbtn As System.Windows.Forms.Button
    Friend WithEvents cancelbtn As System.Windows.Forms.Button
End Class
