''' <summary>
''' CNC / 模切 入库、出库: shows one routing sheet and its step for the mode, so the operator
''' confirms the move before App_LJ saves the completion. OK confirms, Cancel aborts the save.
''' </summary>
Public Class frmApp_LJ

    Private ReadOnly env As BFO.Env
    Private ReadOnly FInterID As Integer
    Private ReadOnly gxName As String
    Private ReadOnly mode As ModeE

    Public Sub New(env As BFO.Env, FInterID As Integer, gxName As String, mode As ModeE)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        Me.env = env
        Me.FInterID = FInterID
        Me.gxName = gxName
        Me.mode = mode

        Select Case mode
            Case ModeE.CNCIn : Me.Text = "CNC入库"
            Case ModeE.CNCOut : Me.Text = "CNC出库"
            Case ModeE.MQIn : Me.Text = "模切入库"
            Case ModeE.MQOut : Me.Text = "模切出库"
        End Select

        LoadData()
    End Sub

    Private Function GetTable(sql As String, ParamArray params() As Object) As DataTable
        Return env.oConn.ExecuteTable(sql, True, params)
    End Function

    ''' <summary>
    ''' The sheet header (bill, product, fed quantity) and the sheet's entry for the step named
    ''' gxName (planned and completed quantity). OK is offered only when the sheet exists.
    ''' </summary>
    Private Sub LoadData()
        lbl_GXName.Text = gxName
        Dim dtBill As DataTable = GetTable("select v1.FBillNo,v1.FQtyTL,tic.FNumber,tic.FName,tic.FModel from icmakeflow v1 left join t_icitem tic on tic.FItemID=v1.FItemID where v1.FInterID=@p0", FInterID)
        If dtBill.Rows.Count = 0 Then
            lbl_FBillNo.Text = "工序流程单不存在"
            lbl_FBillNo.ForeColor = Color.Red
            okbtn.Enabled = False
            Return
        End If
        Dim rBill As DataRow = dtBill.Rows(0)
        lbl_FBillNo.Text = DBModule.TxtD(rBill, "FBillNo")
        lbl_Item.Text = String.Format("[{0}] {1} {2}", DBModule.TxtD(rBill, "FNumber"), DBModule.TxtD(rBill, "FName"), DBModule.TxtD(rBill, "FModel")).TrimEnd()
        lbl_FQtyTL.Text = DBModule.DecD(rBill, "FQtyTL").ToString("0.####")

        Dim dtStep As DataTable = GetTable("select u1.FQtyJH,u1.FQtyLP from icmakeflowentry u1 inner join t_icitem g on g.FItemID=u1.FItemID where u1.FInterID=@p0 and g.FName=@p1 order by u1.FEntryID", FInterID, gxName)
        If dtStep.Rows.Count > 0 Then
            Dim rStep As DataRow = dtStep.Rows(0)
            lbl_FQtyJH.Text = DBModule.DecD(rStep, "FQtyJH").ToString("0.####")
            lbl_FQtyLP.Text = DBModule.DecD(rStep, "FQtyLP").ToString("0.####")
        End If
    End Sub

    Private Sub okbtn_Click(sender As Object, e As EventArgs) Handles okbtn.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cancelbtn_Click(sender As Object, e As EventArgs) Handles cancelbtn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' CNC and 模切 (die-cut), each into or out of stock.
    ''' </summary>
    Public Enum ModeE
        CNCIn
        CNCOut
        MQIn
        MQOut
    End Enum

End Class
