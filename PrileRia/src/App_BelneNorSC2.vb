' Customises the production scan-entry form frmBillJXCEntryDTZT by overriding SubFunc hooks. The
' constructor adjusts the form once. A double-click on the note box opens a material dialog for
' the selected grid row, and choosing an employee may ask for a password. Each scan is saved
' through ScanSaveOne_PrevUncompleted_SaveBefore. It looks up the flow bill and its process entry
' and checks earlier unfinished work. Then it runs per-process side steps (notifications, material
' dialogs, stock bills), saves through the entry step and reloads the form's start, pause and end
' lists. The inherited parent field is the form state that every hook here reads and writes.
Imports BFO

Friend Class App_BelneNorSC2
    Inherits SubFunc
    ''' <summary>
    ''' Recipient name written into the notification row when no employee has FIsTZZT=1.
    ''' </summary>
    Const C_Contact As String = "李明芳"

    Friend Sub New(parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)

        ' Defaults the query window to the last month; DateAdd clamps the day, so from 31 March it
        ' yields the last day of February.
        parent.FDate1.Value = DateAdd("M", -1, Now)
        parent.FDate2.Value = Now
        parent.Label13.Visible = False
        parent.txt_FQtyJH.Visible = False
        parent.btn_update.Visible = False
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal, e.g. O'Neil
    ''' becomes O''Neil; every text value built into queries in this class goes through it except
    ''' the C_Contact constant.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Needs a selected grid row (ActiveRow of at least 1). That row's bill number finds the order
    ''' IDs in ICMakeFlow, and the dialog in WL mode returns the text for the note box. Every path
    ''' returns False, unlike the base default of True. An unknown bill or a cancelled dialog leaves
    ''' the note unchanged.
    ''' </summary>
    Public Overrides Function txt_FNote2_DoubleClick_Before(vsContent As AxFPUSpreadADO.AxfpSpread, txt_FNote2 As TextBox, e As EventArgs) As Boolean
        If vsContent.ActiveRow < 1 Then
            MyEnv.MessageBox.Show("请选中一行", MessageBoxIcon.Warning)
            Return False
        End If
        ' Txt reads from the current Row, so pointing Row at the active row makes the two reads
        ' below come from the selected line.
        vsContent.Row = vsContent.ActiveRow

        ' Columns are found by field name rather than position, so the grid's column order can
        ' change.
        Dim iBillNo As Integer = vsContent.GetColOrder("FBillNo")
        Dim iGxName As Integer = vsContent.GetColOrder("FGXName")

        Dim billNo As String = vsContent.Txt(iBillNo)
        Dim gxName As String = vsContent.Txt(iGxName)

        Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select FMoInterID, FMoEntryID from ICMakeFlow where FBillNo='{0}'", SqlText(billNo)))
        If dt.Rows.Count > 0 Then
            Dim r As DataRow = dt.Rows(0)
            ' IntD reads columns 0 and 1 of the first matching row, FMoInterID and FMoEntryID;
            ' further rows with the same bill number are ignored.
            Using frm As New frmApp_BelneNorSC2(MyEnv, IntD(r, 0), IntD(r, 1), gxName, frmApp_BelneNorSC2.ModeE.WL)
                frm.InitData()
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    txt_FNote2.Text = frm.GetWLStr()
                End If
            End Using
        End If

        Return False
    End Function

    ''' <summary>
    ''' The employee's fmcode acts as a password. An empty or missing value lets the selection
    ''' through with no prompt; otherwise the typed text must match exactly. A cancelled InputBox
    ''' returns an empty string, so it fails.
    ''' </summary>
    Public Overrides Function SetCurrentEmp_Before(FEmpCode As String) As Boolean
        Dim fmCode As String = MyEnv.oConn.ExecuteScalar(String.Format("select fmcode from t_emp where FNumber='{0}'", SqlText(FEmpCode)))
        If Not String.IsNullOrEmpty(fmCode) Then
            Dim p As String = InputBox("请输入密码:", "验证密码")
            If p = fmCode Then
                Return True
            Else
                Toast.ShowError("密码不正确")
                Return False
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Handles one scan for pStep and returns False on every path, reporting the outcome through
    ''' ScanRes instead. ScanRes turns True once _SaveOne runs and False when completion
    ''' confirmation returns Nothing; early exits leave it as the caller passed it.
    ''' </summary>
    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(pStep As frmBillJXCEntryDTZT.EntryStep, timeItem As Tbl.T_GxTime, vecUncompleted As Vector, ByRef txtscanzj As String, IsBatchAuto As Boolean, ByRef lblGXName As String, ByRef lbl_FQtyDD As String, refreshStartPause As Boolean, presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        Dim fAction As Integer = pStep.FAction
        ' With no process code the function ends at once with the default False and leaves
        ' txtscanzj untouched.
        If timeItem.FGxCode Is Nothing Then Exit Function

        ' An empty but non-Nothing code still gets here; a Start scan then needs a chosen process.
        If fAction = EGxState.Start Then
            If String.IsNullOrEmpty(timeItem.FGXCode) Then
                Toast.ShowError("请先选择工序")
                Return False
            End If
        End If

        Dim ICMakeFlow1 As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)
        ' Nothing means the flow bill has no entry for the scanned process. That is reported by
        ' toast in batch mode or a modal dialog otherwise, and the scan text is cleared.
        Dim ICMakeFlowEntry1 As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(ICMakeFlow1.FInterID, timeItem.FGXCode)
        If ICMakeFlowEntry1 Is Nothing Then
            PlayWavSound()
            Dim errMsg As String = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
            If IsBatchAuto Then
                Toast.ShowError(errMsg)
            Else
                BFO.FrmRlt.ShowDialog(errMsg)
            End If

            txtscanzj = String.Empty
            Return False
        End If

        Dim FCount As Integer = -1
        ' FCount starts at -1. When _CheckPrevUncompleted fails, everything below is skipped and
        ' only the scan text is cleared at the end.
        If pStep._CheckPrevUncompleted(txtscanzj.Trim(), timeItem, ICMakeFlowEntry1.Gx.FGXName, timeItem.FJTNumber, FCount, 0, IsBatchAuto) Then
            lblGXName = ICMakeFlowEntry1.Gx.FGXName
            lbl_FQtyDD = ICMakeFlow1.FQtyDD
            Dim dtNow As DateTime = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
            Dim AutoInc As Integer = 0
            ' Employee for the scan: its machine number fills FJTNumber when the scan brought
            ' none, and its name is the sender of notifications.
            Dim oEmp1 As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
            If timeItem.FJTNumber Is Nothing Then timeItem.FJTNumber = oEmp1.FJTNumber

            '获取员工下一个工序
            timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, fAction)
            ' On completion the per-process side steps run before the save. The four named
            ' processes need material entries and send notifications; other processes open a
            ' dialog chosen by a keyword in the name.
            If fAction = EGxState.Complete Then
                Dim bZero As Boolean = timeItem.IsZeroHour_GxHour_FHourSJ(BFO.DBUtil.GetDBDateTime(MyEnv.oConn))
                If bZero Then
                    Toast.ShowWarning("实际工时低于36秒将不统计工时")
                End If

                ' Reloads the process item from its code so ticGx.FName, tested below, matches the
                ' scanned process.
                If Not String.IsNullOrEmpty(timeItem.FGxCode) Then
                    timeItem.ticGx = New Tbl.T_ICItem(0, timeItem.FGxCode, Nothing, MyEnv.oConn)
                End If
                Select Case timeItem.ticGx.FName
                    Case "完工申请", "完工确认", "入库申请", "入库确认"
                        '发送通知
                        Try
                            ' By position the row gives order IDs (0, 1), flow FInterID (2), order
                            ' number FUPC (3) and item ID (4), all read by the notification code
                            ' below.
                            Dim dt1 As DataTable = MyEnv.oConn.Execute(String.Format("select fmointerid,fmoentryid,finterid,fupc,fitemid from icmakeflow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                            If dt1.Rows.Count > 0 Then
                                Dim dt1_0 As DataRow = dt1.Rows(0)
                                Dim FMOInterID As Integer = IntD(dt1_0, 0)
                                Dim FMOEntryID As Integer = IntD(dt1_0, 1)
                                ' Zero IDs mean the flow has no manufacturing order behind it, so
                                ' completion is refused with a message.
                                If FMOInterID > 0 AndAlso FMOEntryID > 0 Then
                                    Dim dtbk As DataTable = MyEnv.oConn.Execute(String.Format("select sum(a.FEntryNum2) from icbackentry a where a.FMOInterID = {0} and a.FMOEntryID = {1}", FMOInterID, FMOEntryID))
                                    ' The sum has one row even with no material entries: a NULL sum means none.
                                    If dtbk.Rows.Count > 0 AndAlso Not IsDBNull(dtbk.Rows(0)(0)) Then
                                        ' The warehousing-confirmation process sends nothing. The
                                        ' other three insert one T_TOPWxMes row per employee with
                                        ' FIsTZZT=1, or a single row for C_Contact when none is
                                        ' flagged.
                                        If timeItem.ticGx.FName <> "入库确认" Then
                                            Dim dt2 As DataTable = MyEnv.oConn.Execute("select FName from t_Emp where FIsTZZT=1")
                                            If dt2.Rows.Count > 0 Then
                                                For Each dt2_0 As DataRow In dt2.Rows
                                                    ' Item number, order number and summary come from
                                                    ' dt1_0 and are the same for every recipient; only
                                                    ' FUserNameD changes per row.
                                                    Dim FItemID As Integer = IntD(dt1_0, 4)
                                                    Dim FItemNumber As String = MyEnv.oConn.ExecuteScalar(String.Format("select fnumber from t_icitem where FItemID = {0}", FItemID))
                                                    Dim FUPC As String = TxtD(dt1_0, 3)
                                                    Dim FDesc2 As String = String.Format("工单号:{0},订单号:{1},料号:{2},工序:{3},数量:{4}。", timeItem.FBillNo, FUPC, FItemNumber, timeItem.ticGx.FName, timeItem.FQtyJH)
                                                    Dim FInterID As Integer = IntD(dt1_0, 2)
                                                    ' Placeholder {4} fills FNote with the pause reason.
                                                    ' {5} to {10} fill FDesc1 with the summary and
                                                    ' FDesc2 to FDesc6 with bill, order number, item
                                                    ' number, process name and quantity.
                                                    Dim sqlTongZhi As String = String.Format("insert into T_TOPWxMes(FDate,FStatus,FStationS,FUserNameS,FPhoneD,FUserNameD,
FObjectID,FFunc,FInterID,FEntryID,FItemID,
FNote,FDesc1,FDesc2,FDesc3,FDesc4,FDesc5,FDesc6,FTopTZ,FWxTZ)  
                                        values (getdate(),0,'{0}','{1}','','{2}',
99,'',{3},0,0,
'{4}','{5}','{6}','{7}','{8}','{9}','{10}','1','1')", SqlText(New NetLocal().GetMachineName()), SqlText(oEmp1.FName), SqlText(TxtD(dt2_0, 0)), FInterID, SqlText(timeItem.FPauseYY), SqlText(FDesc2), SqlText(timeItem.FBillNo), SqlText(FUPC), SqlText(FItemNumber), SqlText(timeItem.ticGx.FName), timeItem.FQtyJH)
                                                    MyEnv.oConn.ExecuteNonQuery(sqlTongZhi)
                                                Next
                                            Else
                                                Dim FItemID As Integer = IntD(dt1_0, 4)
                                                Dim FItemNumber As String = MyEnv.oConn.ExecuteScalar(String.Format("select fnumber from t_icitem where FItemID = {0}", FItemID))
                                                Dim FUPC As String = TxtD(dt1_0, 3)
                                                Dim FDesc2 As String = String.Format("工单号:{0},订单号:{1},料号:{2},工序:{3},数量:{4}。", timeItem.FBillNo, FUPC, FItemNumber, timeItem.ticGx.FName, timeItem.FQtyJH)
                                                Dim FInterID As Integer = IntD(dt1_0, 2)
                                                Dim sqlTongZhi As String = String.Format("insert into T_TOPWxMes(FDate,FStatus,FStationS,FUserNameS,FPhoneD,FUserNameD,
FObjectID,FFunc,FInterID,FEntryID,FItemID,
FNote,FDesc1,FDesc2,FDesc3,FDesc4,FDesc5,FDesc6,FTopTZ,FWxTZ)  
                                        values (getdate(),0,'{0}','{1}','','{2}',
99,'',{3},0,0,
'{4}','{5}','{6}','{7}','{8}','{9}','{10}','1','1')", SqlText(New NetLocal().GetMachineName()), SqlText(oEmp1.FName), C_Contact, FInterID, SqlText(timeItem.FPauseYY), SqlText(FDesc2), SqlText(timeItem.FBillNo), SqlText(FUPC), SqlText(FItemNumber), SqlText(timeItem.ticGx.FName), timeItem.FQtyJH)
                                                MyEnv.oConn.ExecuteNonQuery(sqlTongZhi)
                                            End If
                                        End If
                                    Else
                                        MyEnv.MessageBox.Show("无备料，无法完工入库！", MessageBoxIcon.Error)
                                        Return False
                                    End If
                                Else
                                    MyEnv.MessageBox.Show("没有计划生成，无法完工入库！", MessageBoxIcon.Error)
                                    Return False
                                End If
                            Else
                                MyEnv.MessageBox.Show("找不到工序单据，无法完工入库！。", MessageBoxIcon.Error)
                                Return False
                            End If
                        Catch ex As Exception
                            ' Errors in these queries and inserts are logged and swallowed, so the
                            ' save goes on. The refusal Returns above sit inside the Try and still
                            ' end the function.
                            Log.[Error](ex, "中图扫码完工发送通知时报错")
                        End Try
                    Case Else
                        ' Keywords are tested in order, so a name holding several of them opens
                        ' only the first matching dialog (BL, QL or TC mode). Cancelling a dialog
                        ' aborts the scan without saving; an unknown bill skips the dialog.
                        If timeItem.ticGx.FName.IndexOf("补料") > -1 Then
                            Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select FMoInterID,FMoEntryID from ICMakeFlow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                            If dt.Rows.Count > 0 Then
                                Dim r As DataRow = dt.Rows(0)
                                Using frm As New frmApp_BelneNorSC2(MyEnv, IntD(r, 0), IntD(r, 1), timeItem.ticGx.FName, frmApp_BelneNorSC2.ModeE.BL)
                                    frm.InitData()
                                    If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                        Return False
                                    End If
                                End Using
                            End If
                        ElseIf timeItem.ticGx.FName.IndexOf("发料") > -1 Then
                            Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select FMoInterID,FMoEntryID from ICMakeFlow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                            If dt.Rows.Count > 0 Then
                                Dim r As DataRow = dt.Rows(0)
                                Using frm As New frmApp_BelneNorSC2(MyEnv, IntD(r, 0), IntD(r, 1), timeItem.ticGx.FName, frmApp_BelneNorSC2.ModeE.QL)
                                    frm.InitData()
                                    If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                        Return False
                                    End If
                                End Using
                            End If
                        ElseIf timeItem.ticGx.FName.IndexOf("退仓") > -1 Then
                            Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select FMoInterID,FMoEntryID from ICMakeFlow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                            If dt.Rows.Count > 0 Then
                                Dim r As DataRow = dt.Rows(0)
                                Using frm As New frmApp_BelneNorSC2(MyEnv, IntD(r, 0), IntD(r, 1), timeItem.ticGx.FName, frmApp_BelneNorSC2.ModeE.TC)
                                    frm.InitData()
                                    If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                                        Return False
                                    End If
                                End Using
                            End If
                        End If
                End Select
            End If

            ' With a previous completed step, a Start scan takes that completion's FQtyLP. Without
            ' one, it is FQtyJH minus FQtyLP floored at zero: 100 planned and 120 done gives 0,
            ' and 100 and 30 gives 70.
            Dim QtyWG_JHLP As Double = 0
            Dim prevTime As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem()
            If prevTime IsNot Nothing Then
                ' FEntryText3 is carried over from the previous completion only when the form's
                ' custom settings link that field.
                If parent._customSet IsNot Nothing AndAlso parent._customSet.IsLinkPrevGx("FEntryText3") Then
                    timeItem.FEntryText3 = prevTime.FEntryText3
                End If

                If fAction = EGxState.Start Then
                    QtyWG_JHLP = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(prevTime.FIDWG)
                End If
            Else
                QtyWG_JHLP = Math.Max(ICMakeFlowEntry1.FQtyJH - ICMakeFlowEntry1.FQtyLP, 0)
            End If

            ' Saves the record and returns its field values; AutoInc is later used as the grid row
            ' to update after confirmation.
            Dim dict As Dictionary = pStep._SaveOne(pStep.vsContent, Nothing, 0, Nothing, timeItem, oEmp1, ICMakeFlowEntry1.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo, timeItem.FQtyJH, dtNow, AutoInc, presetValue)
            ScanRes = True

            If fAction = EGxState.Complete Then
                If Tbl.T_GxTime.FGxTimeCompletedConfirm Then '确认完工
                Else
                    ' Confirmation runs here only when the shared FGxTimeCompletedConfirm flag is
                    ' off; a Nothing result marks the scan failed through ScanRes.
                    Dim MxItem As Tbl.ICMakeFlowEntryMX = pStep.ConfirmCompleted(ICMakeFlowEntry1, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, dtNow, presetValue, -1)
                    If MxItem IsNot Nothing Then
                        If (ICMakeFlowEntry1.FInterID > 0) AndAlso (ICMakeFlowEntry1.FEntryID > 0) Then
                            ' A stock bill is only generated when no non-cancelled icstockbill
                            ' with ftrantype 2 already has entries with source type 99 from this
                            ' flow.
                            If MyEnv.oConn.Execute("select 1 from icstockbillentry where finterid in (select finterid from icstockbill where ftrantype=2 and fcancellation=0) and fsourcetrantype=99 and fsourceinterid=" & ICMakeFlowEntry1.FInterID).Rows.Count > 0 Then
                            Else
                                Dim iMaxEntryID As Integer = MyEnv.oConn.ExecuteScalar(String.Format("select max(FEntryID) maxEntryID from icmakeflowentry where FInterID={0}", ICMakeFlowEntry1.FInterID))
                                ' Only the last process entry, the one with the highest FEntryID,
                                ' can lead to bill generation.
                                If ICMakeFlowEntry1.FEntryID = iMaxEntryID Then
                                    Dim dtFQL As DataTable = MyEnv.oConn.Execute(String.Format("select a.FQtyLP,b.FQtyTL,tic.FName from icmakeflowentry a inner join icmakeflow b on a.finterid=b.finterid inner join t_icitem tic on tic.FItemID=a.FItemID where a.FInterID={0} and a.FEntryID={1}", ICMakeFlowEntry1.FInterID, ICMakeFlowEntry1.FEntryID))
                                    If dtFQL.Rows.Count > 0 Then
                                        Dim tr As DataRow = dtFQL.Rows(0)
                                        Dim FQtyLP As Decimal = DecD(tr, 0)
                                        Dim FQtyTL As Decimal = DecD(tr, 1)
                                        Dim FName As String = TxtD(tr, 2)
                                        ' FQtyLP must equal the flow's FQtyTL and be above zero:
                                        ' 50 and 50 generates a bill, while 0 and 0 or 48 and 50
                                        ' do not.
                                        If FQtyLP = FQtyTL AndAlso FQtyTL > 0 Then
                                            ' Items whose name holds the issue keyword go straight
                                            ' to the stock named 生产仓 with no prompt; if that stock
                                            ' is not found nothing is generated.
                                            If FName.IndexOf("发料") > -1 Then
                                                Dim iStockID As Integer = MyEnv.oConn.ExecuteScalar("select FItemID from t_stock where FName='生产仓'")
                                                If iStockID > 0 Then
                                                    Dim D As New Dictionary
                                                    D("FDCStockID") = iStockID
                                                    Dim FInterID As Integer = JYPublicBase.TOPERP.modGenBill.GenBillDataBy99(MyEnv, ICMakeFlowEntry1.FInterID, 0, "", 2, D, False)
                                                End If
                                            Else
                                                ' Other items prompt for a warehouse. A cancelled
                                                ' choice only shows an error, and the new bill
                                                ' number is shown when generation returns a positive
                                                ' FInterID.
                                                Toast.ShowInfo("最后一道工序的完工数量已达到投产数量,请选择仓库进行产品入库", 3000)
                                                Dim dSel = MyEnv.oSel.ShowSelect("SelStock", MyEnv.oConn, MyEnv.oConnLoc, "", True)
                                                If dSel IsNot Nothing Then
                                                    Dim D1 As New Dictionary
                                                    D1("FDCStockID") = dSel.Int("FItemID")
                                                    Dim FInterID As Integer = JYPublicBase.TOPERP.modGenBill.GenBillDataBy99(MyEnv, ICMakeFlowEntry1.FInterID, 0, "", 2, D1, False)
                                                    If FInterID > 0 Then
                                                        Dim FBillNo As String = MyEnv.oConn.ExecuteScalar(String.Format("select FBillNo from icstockbill where FInterID={0}", FInterID))
                                                        MyEnv.MessageBox.Show(String.Format("已生成入库单,单号:{0}", FBillNo), MessageBoxIcon.Information)
                                                    End If
                                                Else
                                                    Toast.ShowError("没有选择仓库,后续请到对应的工序流程单进行产品入库")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Writes the confirmed detail's FID and FQtyLP into dict and then into
                        ' grid row AutoInc, and reloads the three step lists when
                        ' refreshStartPause is set.
                        PlayWavSound(PlayWavTag.红包)
                        dict.Item("FIDWG") = MxItem.FID
                        dict.Item("FQtyLP") = MxItem.FQtyLP

                        DBGridUtil.SetGridRowData(pStep.vsContent, AutoInc, dict)

                        If refreshStartPause Then
                            parent.stepStart.LoadData()
                            parent.stepPause.LoadData()
                            parent.stepEnd.LoadData()
                        End If
                    Else
                        ScanRes = False
                    End If
                End If
            Else
                ' For Start and the other non-complete actions, the lists are reloaded. The form
                ' then refreshes for the action of the previous still-uncompleted record, found
                ' from the new FID.
                If refreshStartPause Then
                    parent.stepStart.LoadData()
                    parent.stepPause.LoadData()
                    parent.stepEnd.LoadData()

                    Dim itemConfirm As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(dict.Int("FID"))
                    If itemConfirm IsNot Nothing Then
                        parent.RefreshData(itemConfirm.FAction)
                    End If
                End If

                If fAction = EGxState.Start Then
                    parent.ReStartTimer_OfficeWork(True)
                End If

                PlayWavSound(PlayWavTag.铃)

                '判断是否只能存在一笔的工序
                If Not String.IsNullOrEmpty(timeItem.FGxCode) Then
                    ' A process flagged FGXOnlyOne=1 may have only one open record. The scan is
                    ' passed straight to the end step to close it, using the form's current
                    ' employee code and process label.
                    Dim exit_dt As DataTable = MyEnv.oConn.Execute(String.Format("select 1 from t_icitem where fnumber='{0}' and FGXOnlyOne=1", SqlText(timeItem.FGxCode)))
                    If exit_dt.Rows.Count > 0 Then
                        parent.stepEnd.ScanSaveOne(Nothing, Nothing, timeItem.FBillNo, parent.txtEmpCode.Text, parent.lbl_FGXName3.Text, "0", timeItem.FBillNo, True, Nothing, False, Nothing)
                    End If
                End If
            End If
        End If

        ' Paths that reach the end clear the scan text and return False, whether or not the record
        ' was saved.
        txtscanzj = String.Empty
        Return False
    End Function
End Class
