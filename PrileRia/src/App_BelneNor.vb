Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports BFO
''' <summary>
''' Adds a check that runs before a scanned process-step record is saved. Only the save action is
''' checked, and a fixed list of step names is let through at once. For any other step, it looks up
''' the flow bill's internal ID in ICMakeFlow and refuses a blank machine or step name or an unknown
''' bill. It also refuses when the same machine still has an open run of another bill in t_gxtime.
''' Last, it compares the step's completed quantity with the order quantity: an overrun only warns,
''' and a shortfall asks the operator to confirm. All reads go through MyEnv.oConn, and the ByRef
''' label and scan parameters are never changed.
''' </summary>
Friend Class App_BelneNor : Inherits SubFunc
    Friend Sub New(ByVal parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)

    End Sub


    ''' <summary>
    ''' Check run before a scanned save; returning False stops the save, and every action other than
    ''' eaSave passes through.
    ''' </summary>
    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(ByVal pStep As frmBillJXCEntryDTZT.EntryStep, ByVal timeItem As PrileRia.Tbl.T_GxTime, ByVal vecUncompleted As BFO.Vector, _
                                             ByRef txtscanzj As String, ByVal IsBatchAuto As Boolean, _
                                             ByRef lblGXName As String, _
                                             ByRef lbl_FQtyDD As String, ByVal refreshStartPause As Boolean, ByVal presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        Select Case pStep.FAction '保存前 判断是什么状态
            Case frmBillJXCEntryDTZT.EntryStep.eaSave '当为保存时，判断扫描的单据是否为之前发生过的 工序流程单单号
                Dim strSql As String, strSqlLP As String, strSqlDD As String, strSqlCHK As String
                Dim rs As ADODB.Recordset, rsSum As ADODB.Recordset, rsSumDD As ADODB.Recordset
                Dim rsChk As ADODB.Recordset
                Dim dFInterID As Integer '流程卡的接口号FInterID的行号
                Dim dFQtyLP As Integer, dFQtyDD As Integer
                Dim sFBillNo As String, sFGXName As String, sFJTNumber As String, sFGXCode As String    '工序编号
                sFBillNo = timeItem.FBillNo
                sFGXName = timeItem.ticGx.FName
                sFJTNumber = timeItem.FJTNumber
                sFGXCode = timeItem.FGXCode
                sFBillNo = sFBillNo.Trim()
                '工序名称用于判断，工序流程单号用于核对
                '2021年9月12日，工艺更改，如下工序不起作用（可以继续开工），但是不能输入进度
                Select Case sFGXName
                    ' These steps skip every check below and are saved straight away.
                    Case "下料1", "钳攻螺纹", "品检1", _
                        "品检2", "入库检验", "采购下料", _
                        "入库", "激光打标", "去披锋", _
                        "钳工打磨抛光", "钳工喷砂", "攻螺纹", _
                        "铰孔", "过螺纹孔", "镶牙套", _
                        "攻螺纹1", "下料2"
                        Return True
                End Select
                '根据工序流程单号，找到工序流程单里面的流程卡的详细信息内码
                strSql = String.Format("Select FInterID From ICMakeFlow " + "Where FBillNo='" + sFBillNo.Replace("'", "''") + "'")
                ' Single quotes in the bill number are doubled so the SQL literal stays intact.
                rs = MyEnv.oConn.Execute(strSql)
                dFInterID = rs.Int("FInterID")
                rs.Dispose()
                ' In Visual Basic a String compared with Nothing also matches "", so an empty
                ' machine or step name stops the save.
                If sFJTNumber = Nothing Or sFGXName = Nothing Then
                    MsgBox("请检查工序和机台是否为空！", MsgBoxStyle.OkOnly, "信息提示")
                    Return False
                ElseIf dFInterID = 0 Then
                    ' A lookup result of 0 is taken to mean no matching flow bill was found.
                    MsgBox("请检查MKFL开头的工序流程单号，或启动单号为一行", MsgBoxStyle.OkOnly, "信息提示")
                    Return False
                End If
                '判断该工序流程单是否已经在生产
                strSqlCHK = String.Format(String.Format("select COUNT(*)%2 as he ,FGXCode,FJTNumber,FBillNo from  t_gxtime  where FJTNumber='{0}' and FBillNo<>'{1}' and FIDWG=0 and DATEDIFF(day,FActionTime,getdate())<=7 group by FBillNo,FGXCode,FJTNumber", sFJTNumber.Replace("'", "''"), sFBillNo.Replace("'", "''")))
                ' Scans of this machine from the last 7 days are grouped per bill, step and
                ' machine, leaving out the current bill and rows whose FIDWG is not 0. COUNT(*)%2
                ' is 1 for an odd count: 3 scans give 1, read as started but not stopped.
                rsChk = MyEnv.oConn.Execute(strSqlCHK)
                Dim pd As Integer
                Dim BillNochk As String
                ' The grouped rows are read until one is still running (an odd count of scans).
                Do While Not rsChk.EOF
                    ' Because of the modulo, he is only ever 0 or 1.
                    pd = rsChk.Int("he")
                    BillNochk = rsChk.Txt("FBillNo")
                    If pd >= 1 Then Exit Do
                    rsChk.MoveNext()
                Loop
                rsChk.Dispose()
                ' pd starts at 0 and keeps the value from the row that ended the loop, so it stays
                ' 0 when no rows come back and only an open run blocks the save.
                If pd >= 1 Then
                    ' BillNochk holds the bill still running on this machine, taken from the same
                    ' row that set pd.
                    MsgBox("此机台已经在启动,工序流程单为:" + BillNochk + " ", MsgBoxStyle.OkOnly, "信息提示")
                    Return False
                End If
                '根据流程卡接口号拿到分录流程卡里面的流程卡完成的数量
                strSqlLP = String.Format("Select  sum(FQtyLP) As FQtyLP  from ICMakeFlowEntryMX where  FInterID= " + CStr(dFInterID) + " And FItemIDName ='" + sFGXName.Replace("'", "''") + "'")
                ' Completed quantity is summed over the flow bill's detail rows whose step name
                ' matches, so it counts this step only, not the whole bill.
                rsSum = MyEnv.oConn.Execute(strSqlLP)
                dFQtyLP = rsSum.Int("FQtyLP")
                rsSum.Dispose()
                '根据流程卡接口号拿到流程卡的订单数量
                strSqlDD = String.Format("Select  FQtyDD  from ICMakeFlow  where FInterID=" + CStr(dFInterID) + "")
                rsSumDD = MyEnv.oConn.Execute(strSqlDD)
                ' The order quantity is read from the same flow bill header found by FInterID.
                dFQtyDD = rsSumDD.Int("FQtyDD")
                rsSumDD.Dispose()
                Dim SYNumber As Integer
                ' Example: ordered 100, completed 60, remaining 40.
                SYNumber = dFQtyDD - dFQtyLP
                ' An overrun only warns; the save still goes on.
                If dFQtyLP >= dFQtyDD Then
                    ' For example, ordered 100 and completed 120 shows this toast for 4000 ms, and
                    ' the save is still allowed.
                    Toast.ShowWarning("订单数量" + CStr(dFQtyDD) + "," + "完工数量已超过订单数量！", 4000, True)
                    Return True
                ElseIf dFQtyLP < dFQtyDD Then
                    ' Answering No cancels the save.
                    If MsgBox("订单数量" + CStr(dFQtyDD) + "已完成" + CStr(dFQtyLP) + "," + "剩余" + CStr(SYNumber) + "，是否继续？", MsgBoxStyle.YesNo, "信息提示") = MsgBoxResult.No Then
                        Return False
                    End If
                    Return True
                End If
                Return True
        End Select
        Return True
    End Function
End Class
