<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWGInput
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.blyy = New System.Windows.Forms.TextBox()
        Me.blpqtytz = New System.Windows.Forms.TextBox()
        Me.blpqty = New System.Windows.Forms.TextBox()
        Me.notemsg = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.yctime = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.jtname = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.gxname = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.gxnumber = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.itemmodel = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.itemname = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.itemth = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.itemnumber = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.empname = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.empnumber = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gxbillno = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnok = New System.Windows.Forms.Button()
        Me.lpqty = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.beforeempname = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.beforegxname = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cansccount = New System.Windows.Forms.Label()
        Me.lable2222 = New System.Windows.Forms.Label()
        Me.tccount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.blyy, 3, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.blpqtytz, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.blpqty, 3, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.notemsg, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.Label47, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.yctime, 3, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label39, 2, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.jtname, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label37, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label35, 2, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label33, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.Label31, 2, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label29, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.gxname, 3, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label27, 2, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.gxnumber, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label25, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.itemmodel, 3, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label23, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.itemname, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label21, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.itemth, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label19, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.itemnumber, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label17, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.empname, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label15, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.empnumber, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.gxbillno, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnok, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lpqty, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 13
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 417)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'blyy
        '
        Me.blyy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blyy.Location = New System.Drawing.Point(306, 286)
        Me.blyy.Margin = New System.Windows.Forms.Padding(1)
        Me.blyy.Name = "blyy"
        Me.blyy.Size = New System.Drawing.Size(128, 26)
        Me.blyy.TabIndex = 57
        '
        'blpqtytz
        '
        Me.blpqtytz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blpqtytz.Location = New System.Drawing.Point(89, 286)
        Me.blpqtytz.Margin = New System.Windows.Forms.Padding(1)
        Me.blpqtytz.Name = "blpqtytz"
        Me.blpqtytz.Size = New System.Drawing.Size(127, 26)
        Me.blpqtytz.TabIndex = 56
        '
        'blpqty
        '
        Me.blpqty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.blpqty.Location = New System.Drawing.Point(306, 259)
        Me.blpqty.Margin = New System.Windows.Forms.Padding(1)
        Me.blpqty.Name = "blpqty"
        Me.blpqty.Size = New System.Drawing.Size(128, 26)
        Me.blpqty.TabIndex = 55
        '
        'notemsg
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.notemsg, 3)
        Me.notemsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.notemsg.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.notemsg.Location = New System.Drawing.Point(91, 339)
        Me.notemsg.Name = "notemsg"
        Me.notemsg.Size = New System.Drawing.Size(341, 77)
        Me.notemsg.TabIndex = 48
        Me.notemsg.Text = "来自生产计划表体备注"
        Me.notemsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label47
        '
        Me.Label47.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label47.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label47.Location = New System.Drawing.Point(4, 339)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(80, 77)
        Me.Label47.TabIndex = 47
        Me.Label47.Text = "摘要:"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'yctime
        '
        Me.yctime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.yctime.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.yctime.Location = New System.Drawing.Point(308, 312)
        Me.yctime.Name = "yctime"
        Me.yctime.Size = New System.Drawing.Size(124, 26)
        Me.yctime.TabIndex = 40
        Me.yctime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Me.Label39.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label39.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label39.Location = New System.Drawing.Point(221, 312)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(80, 26)
        Me.Label39.TabIndex = 39
        Me.Label39.Text = "异常时间:"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'jtname
        '
        Me.jtname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.jtname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.jtname.Location = New System.Drawing.Point(91, 312)
        Me.jtname.Name = "jtname"
        Me.jtname.Size = New System.Drawing.Size(123, 26)
        Me.jtname.TabIndex = 38
        Me.jtname.Text = "自动嵌线机"
        Me.jtname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label37.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label37.Location = New System.Drawing.Point(4, 312)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(80, 26)
        Me.Label37.TabIndex = 37
        Me.Label37.Text = "机台名称:"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label35
        '
        Me.Label35.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label35.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label35.Location = New System.Drawing.Point(221, 285)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(80, 26)
        Me.Label35.TabIndex = 35
        Me.Label35.Text = "备注信息:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label33.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label33.Location = New System.Drawing.Point(4, 285)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(80, 26)
        Me.Label33.TabIndex = 33
        Me.Label33.Text = "料废数量:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label31.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label31.Location = New System.Drawing.Point(221, 258)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(80, 26)
        Me.Label31.TabIndex = 31
        Me.Label31.Text = "不良数量:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label29.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label29.Location = New System.Drawing.Point(4, 258)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(80, 26)
        Me.Label29.TabIndex = 29
        Me.Label29.Text = "良品数量:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gxname
        '
        Me.gxname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gxname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gxname.Location = New System.Drawing.Point(308, 231)
        Me.gxname.Name = "gxname"
        Me.gxname.Size = New System.Drawing.Size(124, 26)
        Me.gxname.TabIndex = 28
        Me.gxname.Text = "自动嵌线"
        Me.gxname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label27.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label27.Location = New System.Drawing.Point(221, 231)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(80, 26)
        Me.Label27.TabIndex = 27
        Me.Label27.Text = "工序名称:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gxnumber
        '
        Me.gxnumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gxnumber.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gxnumber.Location = New System.Drawing.Point(91, 231)
        Me.gxnumber.Name = "gxnumber"
        Me.gxnumber.Size = New System.Drawing.Size(123, 26)
        Me.gxnumber.TabIndex = 26
        Me.gxnumber.Text = "7.02.005"
        Me.gxnumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label25.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label25.Location = New System.Drawing.Point(4, 231)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 26)
        Me.Label25.TabIndex = 25
        Me.Label25.Text = "工序代码:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'itemmodel
        '
        Me.itemmodel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemmodel.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.itemmodel.Location = New System.Drawing.Point(308, 204)
        Me.itemmodel.Name = "itemmodel"
        Me.itemmodel.Size = New System.Drawing.Size(124, 26)
        Me.itemmodel.TabIndex = 24
        Me.itemmodel.Text = "YC6-1.5/YL-1.5P(4极)"
        Me.itemmodel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label23.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label23.Location = New System.Drawing.Point(221, 204)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 26)
        Me.Label23.TabIndex = 23
        Me.Label23.Text = "物料规格:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'itemname
        '
        Me.itemname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.itemname.Location = New System.Drawing.Point(91, 204)
        Me.itemname.Name = "itemname"
        Me.itemname.Size = New System.Drawing.Size(123, 26)
        Me.itemname.TabIndex = 22
        Me.itemname.Text = "定子嵌线(自动）"
        Me.itemname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label21.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label21.Location = New System.Drawing.Point(4, 204)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(80, 26)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "物料名称:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'itemth
        '
        Me.itemth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemth.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.itemth.Location = New System.Drawing.Point(308, 177)
        Me.itemth.Name = "itemth"
        Me.itemth.Size = New System.Drawing.Size(124, 26)
        Me.itemth.TabIndex = 20
        Me.itemth.Text = "YM5.671.134"
        Me.itemth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label19.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.Location = New System.Drawing.Point(221, 177)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 26)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "物料图号:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'itemnumber
        '
        Me.itemnumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemnumber.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.itemnumber.Location = New System.Drawing.Point(91, 177)
        Me.itemnumber.Name = "itemnumber"
        Me.itemnumber.Size = New System.Drawing.Size(123, 26)
        Me.itemnumber.TabIndex = 18
        Me.itemnumber.Text = "3.66.0107"
        Me.itemnumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label17.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.Location = New System.Drawing.Point(4, 177)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 26)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "物料代码:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'empname
        '
        Me.empname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.empname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.empname.Location = New System.Drawing.Point(308, 150)
        Me.empname.Name = "empname"
        Me.empname.Size = New System.Drawing.Size(124, 26)
        Me.empname.TabIndex = 16
        Me.empname.Text = "张三"
        Me.empname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label15.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(221, 150)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 26)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "员工姓名:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'empnumber
        '
        Me.empnumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.empnumber.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.empnumber.Location = New System.Drawing.Point(91, 150)
        Me.empnumber.Name = "empnumber"
        Me.empnumber.Size = New System.Drawing.Size(123, 26)
        Me.empnumber.TabIndex = 14
        Me.empnumber.Text = "003.02.0003"
        Me.empnumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label13.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.Location = New System.Drawing.Point(4, 150)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 26)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "员工代码:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gxbillno
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gxbillno, 3)
        Me.gxbillno.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gxbillno.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gxbillno.Location = New System.Drawing.Point(91, 123)
        Me.gxbillno.Name = "gxbillno"
        Me.gxbillno.Size = New System.Drawing.Size(341, 26)
        Me.gxbillno.TabIndex = 12
        Me.gxbillno.Text = "MKFL000046"
        Me.gxbillno.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label11.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(4, 123)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 26)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "系统单号:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label1, 3)
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 40)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "添加完工"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnok
        '
        Me.btnok.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnok.Location = New System.Drawing.Point(305, 1)
        Me.btnok.Margin = New System.Windows.Forms.Padding(0)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(130, 40)
        Me.btnok.TabIndex = 1
        Me.btnok.Text = "确定"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'lpqty
        '
        Me.lpqty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lpqty.Location = New System.Drawing.Point(89, 259)
        Me.lpqty.Margin = New System.Windows.Forms.Padding(1)
        Me.lpqty.Name = "lpqty"
        Me.lpqty.Size = New System.Drawing.Size(127, 26)
        Me.lpqty.TabIndex = 54
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel1.SetColumnSpan(Me.TableLayoutPanel2, 4)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.beforeempname, 3, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label9, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.beforegxname, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.cansccount, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lable2222, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.tccount, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(1, 42)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel1.SetRowSpan(Me.TableLayoutPanel2, 3)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(434, 80)
        Me.TableLayoutPanel2.TabIndex = 61
        '
        'beforeempname
        '
        Me.beforeempname.AutoSize = True
        Me.beforeempname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.beforeempname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.beforeempname.Location = New System.Drawing.Point(305, 53)
        Me.beforeempname.Name = "beforeempname"
        Me.beforeempname.Size = New System.Drawing.Size(125, 26)
        Me.beforeempname.TabIndex = 8
        Me.beforeempname.Text = "李四"
        Me.beforeempname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(219, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 26)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "前交接人:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'beforegxname
        '
        Me.beforegxname.AutoSize = True
        Me.beforegxname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.beforegxname.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.beforegxname.Location = New System.Drawing.Point(90, 53)
        Me.beforegxname.Name = "beforegxname"
        Me.beforegxname.Size = New System.Drawing.Size(122, 26)
        Me.beforegxname.TabIndex = 6
        Me.beforegxname.Text = "手工绕线"
        Me.beforegxname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 26)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "工序名称:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cansccount
        '
        Me.cansccount.AutoSize = True
        Me.cansccount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cansccount.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cansccount.Location = New System.Drawing.Point(305, 27)
        Me.cansccount.Name = "cansccount"
        Me.cansccount.Size = New System.Drawing.Size(125, 25)
        Me.cansccount.TabIndex = 4
        Me.cansccount.Text = "10"
        Me.cansccount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lable2222
        '
        Me.lable2222.AutoSize = True
        Me.lable2222.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lable2222.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lable2222.Location = New System.Drawing.Point(219, 27)
        Me.lable2222.Name = "lable2222"
        Me.lable2222.Size = New System.Drawing.Size(79, 25)
        Me.lable2222.TabIndex = 3
        Me.lable2222.Text = "可生产数:"
        Me.lable2222.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tccount
        '
        Me.tccount.AutoSize = True
        Me.tccount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tccount.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tccount.Location = New System.Drawing.Point(90, 27)
        Me.tccount.Name = "tccount"
        Me.tccount.Size = New System.Drawing.Size(122, 25)
        Me.tccount.TabIndex = 2
        Me.tccount.Text = "50"
        Me.tccount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 25)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "生产数量:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label2, 4)
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(426, 25)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "前道工序:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmWGInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 417)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWGInput"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "信息补充"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents notemsg As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents yctime As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents jtname As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents gxnumber As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents itemmodel As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents itemname As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents itemth As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents itemnumber As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents empname As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents empnumber As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents gxbillno As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents blyy As TextBox
    Friend WithEvents blpqtytz As TextBox
    Friend WithEvents blpqty As TextBox
    Friend WithEvents lpqty As TextBox
    Friend WithEvents gxname As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents beforeempname As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents beforegxname As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents cansccount As Label
    Friend WithEvents lable2222 As Label
    Friend WithEvents tccount As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnok As Button
End Class
