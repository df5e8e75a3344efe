' Handles the form's button and key events for entering a full-order number, recording process
' start and completion per serial number or per employee, and deleting recorded rows. Entering a
' number in txt_BillNoToGX finds or creates the matching icmakeflow bill and stores its FBillNo in
' txt_BillNoToGX.Tag. Button1 and Button2 refuse to run until that Tag is set, and both read the
' process from cmb_gx. The delete handlers remove rows from ICMakeFlowEntryMX and t_gxtime, or
' from m_Tbl, then reload the matching step grid. The nested EntryStepHB class lays out one of
' three side-by-side step panels and owns that panel's grid context menu and completion
' cancelling.
#Region "Imports"
Imports System.Windows.Forms
Imports JYPublicBase.TOPERP
Imports JYPublicBase.TOPERP.MdlMain
Imports BFO
Imports BFO.Ex
Imports PrileRia.DBModule
Imports BFO.Hb
#End Region
Partial Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

#Region "Member variables "

#End Region

#Region "GX标准流程"
    ''' <summary>
    ''' Pressing Enter resolves the typed FUPC in two stages. The number must first exist in
    ''' icmrpentry. If icmakeflow already has a bill with that FUPC, that bill is reused; otherwise
    ''' a new bill is generated from the icmrpentry row. A failed lookup returns before the Tag is
    ''' touched, so the previous bill stays in the Tag.
    ''' </summary>
    Private Sub txt_BillNoToGX_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_BillNoToGX.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim txtBox = DirectCast(sender, TextBox)
            Dim MakeFlowNO As String = txtBox.Text
            If String.IsNullOrEmpty(txtBox.Text) Then
                Toast.ShowError("输入单号为空", 5000, True)
                Return
            End If
            ' Single quotes are doubled so the typed number stays inside the SQL literal. Only the
            ' first matching row is kept, and its FInterID, FEntryID and FItemID are used only
            ' when no flow bill exists yet.
            Dim dtMake = MyEnv.oConn.Execute($"select FInterID,FEntryID,FItemID from icmrpentry where FUPC='{Replace(MakeFlowNO, "'", "''")}'")
            If dtMake.Rows.Count < 1 Then
                Toast.ShowError("全程订单号输入不正确", 5000, True)
                Return
            End If
            Dim dr = dtMake.Rows(0)
            Try
                ' Fields are read by position, so TxtD/DecD/IntD here mean 0 FBillNo, 1 FInterID,
                ' 2 FQtyDD and 3 FItemID. Reordering this select list changes what each index
                ' reads.
                Dim dtBillInfo = MyEnv.oConn.Execute($"select FBillNo,FInterID,FQtyDD,FItemID from icmakeflow where FUPC='{Replace(MakeFlowNO, "'", "''")}'")
                If dtBillInfo.Rows.Count > 0 Then
                    '单据流程卡录入过,判断是否流程卡物料没有绑定工序，如果没有，则跳出选择，否则使用绑定物料
                    Dim drBillInfo = dtBillInfo.Rows(0)
                    ' The Tag holds the bill number, while the box text keeps the scanned FUPC;
                    ' later handlers query icmakeflow by the Tag.
                    txtBox.Tag = TxtD(drBillInfo, 0)     '将单号用Tag保存
                    textFQtyDD.Text = DecD(drBillInfo, 2)
                    ' With no process selected, only the material description is shown and
                    ' txtprice keeps whatever it held before.
                    If (cmb_gx.SelectedIndex < 0) Then
                        '未绑定工序时，显示流程卡物料
                        Dim dtItem = MyEnv.oConn.Execute($"select FNumber,FName,FModel from t_icitem where fitemid={IntD(drBillInfo, 3)}")
                        If dtItem.Rows.Count > 0 Then
                            Dim drItem = dtItem.Rows(0)
                            txtwl.Text = $"物料代码:{TxtD(drItem, 0)},物料名称:{TxtD(drItem, 1)},物料型号:{TxtD(drItem, 2)}"
                        End If

                    Else

                        '有绑定工序时,根据工序显示物料和价格
                        Dim SelectedGx = DirectCast(cmb_gx.SelectedItem, BFO.Item(Of String))
                        ' The selected process's item id is spliced into a column name. For
                        ' example, item id 12 reads column FHBGX12. When FIsHBDJ is 0, the price
                        ' is 0 whatever that column holds.
                        Dim gxItem As Integer = MyEnv.oConn.ExecuteScalar($"select fitemid from t_icitem where fnumber='{Replace(SelectedGx.Value, "'", "''")}'")
                        Dim dtItem = MyEnv.oConn.Execute($"select FNumber,FName,FModel,(case when FIsHBDJ=0 then 0 else FHBGX{gxItem} end) as price from t_icitem where fitemid={IntD(drBillInfo, 3)}")
                        If dtItem.Rows.Count > 0 Then
                            Dim drItem = dtItem.Rows(0)
                            txtwl.Text = $"物料代码:{TxtD(drItem, 0)},物料名称:{TxtD(drItem, 1)},物料型号:{TxtD(drItem, 2)}"
                            txtprice.Text = DecD(drItem, 3).ToString
                        End If
                    End If
                    Me.RefreshData()

                Else
                    ' Arguments come from the icmrpentry row in the order FInterID (index 0),
                    ' FItemID (index 2), FEntryID (index 1), not in select-list order.
                    Dim ICMakeFlowEntrys = GetLatestCPJHGX(MyEnv, IntD(dr, 0), IntD(dr, 2), IntD(dr, 1))
                    Dim iInterID As Integer = 0
                    Dim billDate As Integer = 0
                    Dim msgError As String = String.Empty

                    ' After the call, iInterID above zero is treated as success and msgError as
                    ' the failure text.
                    GenBill99ByVect(MyEnv, ICMakeFlowEntrys, iInterID, billDate, msgError, Nothing)
                    If iInterID > 0 Then
                        ' In this select list FItemID is index 1 and FQtyDD index 2, unlike the
                        ' lookup in the first branch.
                        Dim dtNewBill = MyEnv.oConn.Execute($"select FBillNo,FItemID,FQtyDD from icmakeflow where finterid={iInterID}")
                        If dtNewBill.Rows.Count > 0 Then
                            Dim drBillInfo = dtNewBill.Rows(0)
                            txtBox.Tag = TxtD(drBillInfo, 0)     '将单号用Tag保存
                            textFQtyDD.Text = DecD(drBillInfo, 2)
                            If (cmb_gx.SelectedIndex < 0) Then
                                '未绑定工序时，显示流程卡物料
                                Dim dtItem = MyEnv.oConn.Execute($"select FNumber,FName,FModel from t_icitem where fitemid={IntD(drBillInfo, 1)}")
                                If dtItem.Rows.Count > 0 Then
                                    Dim drItem = dtItem.Rows(0)
                                    txtwl.Text = $"物料代码:{TxtD(drItem, 0)},物料名称:{TxtD(drItem, 1)},物料型号:{TxtD(drItem, 2)}"
                                End If
                            Else
                                '有绑定工序时,根据工序显示物料和价格
                                Dim SelectedGx = DirectCast(cmb_gx.SelectedItem, BFO.Item(Of String))
                                Dim gxItem As Integer = MyEnv.oConn.ExecuteScalar($"select fitemid from t_icitem where fnumber='{Replace(SelectedGx.Value, "'", "''")}'")
                                Dim dtItem = MyEnv.oConn.Execute($"select FNumber,FName,FModel,(case when FIsHBDJ=0 then 0 else FHBGX{gxItem} end) as price from t_icitem where fitemid={IntD(drBillInfo, 1)}")
                                If dtItem.Rows.Count > 0 Then
                                    Dim drItem = dtItem.Rows(0)
                                    txtwl.Text = $"物料代码:{TxtD(drItem, 0)},物料名称:{TxtD(drItem, 1)},物料型号:{TxtD(drItem, 2)}"
                                    txtprice.Text = DecD(drItem, 3).ToString
                                End If
                            End If
                            Me.RefreshData()
                        End If
                    Else
                        ' The throw happens inside the Try, so the message is shown by the Catch
                        ' below instead of leaving the handler.
                        Throw New CustomerException(msgError, False)
                    End If

                End If

            Catch ex As Exception
                ' Any query or generation failure ends here, and text boxes already filled before
                ' the failure keep their new values.
                BFO.MessageBox.ShowError(ex, Nothing, 0)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks up the bill by the box's text, not its Tag, so the text must be an ICMakeFlow FBillNo.
    ''' Returns Nothing for empty input, an unknown bill, or a bill without entries. Otherwise it
    ''' returns one name/code item per entry row.
    ''' </summary>
    Private Function GetList_BillBindGx() As List(Of BFO.Item(Of String))
        If String.IsNullOrEmpty(txt_BillNoToGX.Text) Then
            Toast.ShowError("未输入流程单号。", 5000, True)
            Return Nothing
        End If
        ' A result below 1 is treated as a missing bill.
        Dim iInterID As Integer = MyEnv.oConn.ExecuteScalar($"select FInterID from ICMakeFlow where FBillNo='{Replace(txt_BillNoToGX.Text, "'", "''")}'")
        If iInterID < 1 Then
            Toast.ShowError("扫描的工序单不存在,请检查", 5000, True)
            Return Nothing
        End If
        ' The inner join yields one row per entry, so an item used by two entries appears twice in
        ' the list.
        Dim dtGxList = MyEnv.oConn.Execute($"select t_icitem.FNumber,t_icitem.FName from ICMakeFlowEntry inner join t_icitem on ICMakeFlowEntry.FItemID=t_icitem.FItemID where ICMakeFlowEntry.FInterID={iInterID}")
        If dtGxList.Rows.Count > 0 Then
            Dim result As New List(Of BFO.Item(Of String))
            For Each dr As DataRow In dtGxList.Rows
                Dim gxCode = TxtD(dr, 0)
                Dim gxName = TxtD(dr, 1)
                ' The name is the display text and the code is the Value, which other handlers
                ' read as the process code.
                result.Add(New BFO.Item(Of String)(gxName, gxCode))
            Next
            Toast.ShowInfo($"共绑定{dtGxList.Rows.Count}道工序", 3000, True)
            Return result
        Else
            Toast.ShowError("扫描的流程单分录没有工序,请检查", 5000, True)
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Enter re-runs RefreshData without any check on the text.
    ''' </summary>
    Private Sub txtss_KeyDown(sender As Object, e As KeyEventArgs) Handles txtss.KeyDown
        If e.KeyCode = Keys.Enter Then
            RefreshData()
        End If
    End Sub
#End Region


#Region "扫描序列号标准流程"

    ''' <summary>
    ''' Records one serial number from txt_FQtyBLP3 for the selected process as started and then
    ''' completed, always with a quantity of 1. The full-order number must have been resolved first.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Text made only of spaces and line breaks counts as empty.
        If Trim(Replace(txt_FQtyBLP3.Text, vbCrLf, "")) = "" Then Exit Sub
        Dim confirmData As New T_GxTimeHB
        If txt_BillNoToGX.Tag Is Nothing Then
            Toast.ShowError(txt_BillNoToGX, "请先输入全程订单号", 1500, True)
            Exit Sub
        End If
        If cmb_gx.SelectedIndex < 0 Then
            Toast.ShowError(cmb_gx, "请选择一个工序", 1500, True)
            Exit Sub
        Else
            Dim FGXCode = DirectCast(cmb_gx.SelectedItem, BFO.Item(Of String)).Value
            Dim BillNo As String = txt_BillNoToGX.Tag

            ' FQtyTL of the bill is taken as the planned quantity.
            Dim dtMake = MyEnv.oConn.Execute("select FQtyTL,FInterID from icmakeflow where FBillNo = '" & Replace(BillNo, "'", "''") & "'")
            If dtMake.Rows.Count > 0 Then
                Dim drMake = dtMake.Rows(0)
                Dim fQty = DblD(drMake, 0)
                confirmData.FQtyJH = fQty '计划数量
                Dim iFInterID As Integer = DBModule.IntD(drMake, 1)
                ' Sums the three recorded quantity columns of this process's detail rows to get
                ' the remaining quantity. For example, plan 10 with 9.5 recorded leaves 0.5 and is
                ' rejected. Plan 10 with 7 recorded leaves 3, but only 1 is saved.
                Dim FQtyLP As Double = MyEnv.oConn.ExecuteScalar("select sum(fqtylp+FQtyBLP+FQtyBLPTZ) from ICMakeFlowEntryMX where finterid =" & iFInterID & " and fitemidnumber = '" & Replace(FGXCode, "'", "''") & "'")
                confirmData.ToMX = New T_GxTimeHB.ConfirmData
                confirmData.ToMX.FQtyBLP = fQty - FQtyLP
                confirmData.ToMX.FBLYY = txt_FBLYY3.Text

                If confirmData.ToMX.FQtyBLP < 1D Then
                    Toast.ShowError(txt_BillNoToGX, "单据剩余可生产数量不足1,请检查", 1500, True)
                    Return
                End If
                ' Overwritten to 1 after the check, so each scan consumes exactly one unit.
                confirmData.ToMX.FQtyBLP = 1D
                ' Start is saved before Complete. A False from either save stops the handler with
                ' the text still in the box.
                If stepPause.ScanXLHSaveOne(EGxState.Start, txt_FQtyBLP3.Text, False, confirmData) = False Then Exit Sub

                If stepPause.ScanXLHSaveOne(EGxState.Complete, txt_FQtyBLP3.Text, False, confirmData) = False Then Exit Sub

                ' The stepEnd grid is reloaded and the input cleared only after both saves
                ' succeed.
                stepEnd.LoadXLHGXData() '更新是汇显示
                txt_FQtyBLP3.Text = ""

            Else
                ' Reached when the bill number in the Tag has no icmakeflow row.
                Toast.ShowError(txt_BillNoToGX, "请选择一个工序", 1500, True)
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' Deletes one serial-number record shown in vsContent2, where column FNumber holds the serial
    ''' number. It runs only after the user confirms and the active row passes three checks.
    ''' </summary>
    Private Sub btn_delete2_Click(sender As Object, e As EventArgs) Handles btn_delete2.Click
        If MyEnv.MessageBox.Question_YesNo("请确认是否删除选中数据?", "HBGXSMXLHDel2", -1) <> DialogResult.Yes Then Exit Sub

        If vsContent2.ActiveRow < 1 Then
            Toast.ShowError("请选择一行数据", -1, True)
            Exit Sub
        End If

        ' Making the active row current lets Int and Txt read from it.
        vsContent2.Row = vsContent2.ActiveRow
        Dim FInterID As Integer = vsContent2.Int("FInterID")
        If FInterID < 1 Then
            Toast.ShowError("单据内码为0", -1, True)
            Exit Sub
        End If
        Dim FGXCode As String = vsContent2.Txt("FGXCode")
        If String.IsNullOrEmpty(FGXCode) Then
            Toast.ShowError("工序代码为空", -1, True)
            Exit Sub
        End If
        Dim FXLH As String = vsContent2.Txt("FNumber")
        If String.IsNullOrEmpty(FXLH) Then
            Toast.ShowError("序列号为空", -1, True)
            Exit Sub
        End If

        ' t_gxtime is keyed by bill number rather than FInterID, so the bill number is fetched
        ' before the deletes.
        Dim BillNo As String = MyEnv.oConn.ExecuteScalar(String.Format("select FBillNo from ICMakeFlow where FInterID={0}", FInterID))

        MyEnv.oConn.ExecuteNonQuery(String.Format("delete from ICMakeFlowEntryMX where FInterID={0} and FItemIDNumber='{1}' and FXLH='{2}'", FInterID, Replace(FGXCode, "'", "''"), Replace(FXLH, "'", "''")))
        MyEnv.oConn.ExecuteNonQuery(String.Format("delete from t_gxtime where FBillNo='{0}' and FGXCode='{1}' and FXLH='{2}'", Replace(BillNo, "'", "''"), Replace(FGXCode, "'", "''"), Replace(FXLH, "'", "''")))
        ' Runs after both deletes so it works from the remaining detail rows.
        UpdateMakeFlowEntry(MyEnv, FInterID)

        ' Reloads the stepPause grid, the one this delete button belongs to.
        stepPause.LoadXLHGXData() '更新是汇显示
    End Sub

#End Region


#Region "扫描人员标准流程"
    ''' <summary>
    ''' Deletes every row whose FSel is 1, not only the active row. The active-row test only ensures
    ''' some row is active.
    ''' </summary>
    Private Sub btn_delete_Click(sender As Object, e As EventArgs) Handles btn_delete.Click
        If MyEnv.MessageBox.Question_YesNo("请确认是否删除选中数据?", "HBGXSMEmpDel") <> DialogResult.Yes Then Exit Sub

        If vsContent.ActiveRow < 1 Then
            Toast.ShowError("请选择一行数据", -1, True)
            Exit Sub
        End If

        Dim idxFNumber As Integer = vsContent.GetColOrder("FNumber")
        Dim idxFAction As Integer = vsContent.GetColOrder("FAction")
        Dim idxFSel As Integer = vsContent.GetColOrder("FSel")
        Dim mRow As Integer = vsContent.MaxRows
        For iRow = 1 To mRow
            vsContent.Row = iRow
            Dim FSel As Integer = vsContent.Int(idxFSel)
            If FSel = 1 Then
                Dim FNumber = vsContent.Txt(idxFNumber)
                Dim FAction = vsContent.Int(idxFAction)
                Dim bgac As New List(Of EGxState)
                '权限控制
                Dim DeleteRight As Integer = 224
                ' Both conditions are needed: the row's employee must be the current employee or
                ' the user a system user, and the user must also hold the Delete right.
                If (FNumber = Me.currentEmp.FEmpCode OrElse CType(MyEnv.CurrentUser, BFO.Tbl.T_User).IsSystemUser(MyEnv.oConn)) AndAlso JYPublicBase.TOPERP.MdlMain.CheckAccessRight(MyEnv.oConn, "SYERP", DeleteRight, "Delete", "") Then

                    Dim oDict As New BFO.Dictionary
                    oDict("FBillNo") = vsContent.Txt("FBillNo")
                    oDict("FEmpCode") = FNumber
                    oDict("FGXCode") = vsContent.Txt("FGXCode")
                    oDict("FIDWG") = vsContent.Int("FIDWG")
                    oDict("FID") = vsContent.Int("FID")

                    ' When the check returns False, the row is skipped without any message and the
                    ' loop continues.
                    Dim IsAllowDelete = stepStart._CheckUnallowUpdate(oDict.Item("FGXCode"), oDict.Txt("FJTNumber"), oDict.Txt("FBillNo"), FNumber, oDict.Txt("FSubGroup"), oDict.Txt("FSeqNo"), oDict.Txt("FGXName"), oDict.Int("FID"))
                    If Not IsAllowDelete Then Continue For
                    ' Empty hook, passed so DeleteLine has a callback to invoke before cancelling.
                    Dim deleteBefore As Action(Of BFO.Dictionary) =
                        Sub(dict)

                        End Sub

                    ' The row's FAction value decides whether completion data is cancelled before
                    ' the row is deleted.
                    DeleteLine(vsContent.Row, False, FAction, vsContent, deleteBefore, oDict)
                    ' One log entry is written per deleted row, with the bill, employee and
                    ' process.
                    WriteSYLog(MyEnv, 77000, DeleteRight, 0, $"工序扫码删除，单号：{oDict.Txt("FBillNo")}，职员：{oDict.Txt("FEmpCode")}，工序：{oDict.Txt("FGXCode")}")
                Else
                    Toast.ShowError("请检查是否有权限删除，如有权限，请检查是否为本人删除", -1, True)
                End If
            End If
        Next
        ' Reloaded once after the loop, so the grid rows stay in place while the loop indexes
        ' them.
        stepStart.LoadEmpGXData()
    End Sub

    ''' <summary>
    ''' For Complete state, the hook runs and the completion rows are cancelled first. In every
    ''' state the m_Tbl row with this FID is deleted afterwards.
    ''' </summary>
    Private Sub DeleteLine(Row As Integer, IsNote As Boolean, gxState As EGxState, vsContent As AxFPUSpreadADO.AxfpSpread, deleteBefore As Action(Of BFO.Dictionary), oDict As BFO.Dictionary)
        If gxState = EGxState.Complete Then
            If deleteBefore IsNot Nothing Then deleteBefore(oDict)
            stepEnd.CancelComplete(vsContent, oDict.Item("FID"), oDict.Item("FIDWG"))
        Else
            If deleteBefore IsNot Nothing Then deleteBefore(oDict)
        End If

        Dim FID = CInt(oDict.Item("FID"))
        ' m_Tbl supplies the table name, so the delete hits whatever table that field names.
        GetDBConn.ExecuteNonQuery(String.Format("delete from {0} where fid= {1}", m_Tbl, FID))

    End Sub

#End Region

#Region "扫描序列号统一流程"
    '删除已完工记录
    Private Sub btn_delete3_Click(sender As Object, e As EventArgs) Handles btn_delete3.Click
        ' Same steps as btn_delete2, but reading vsContent3 and reloading the stepEnd grid.
        If MyEnv.MessageBox.Question_YesNo("请确认是否删除选中数据?", "HBGXSMXLHDel3") <> DialogResult.Yes Then Exit Sub

        If vsContent3.ActiveRow < 1 Then
            Toast.ShowError("请选择一行数据", -1, True)
            Exit Sub
        End If

        ' Making the active row current lets Int and Txt read from it.
        vsContent3.Row = vsContent3.ActiveRow
        Dim FInterID As Integer = vsContent3.Int("FInterID")
        If FInterID < 1 Then
            Toast.ShowError("单据内码为0", -1, True)
            Exit Sub
        End If
        Dim FGXCode As String = vsContent3.Txt("FGXCode")
        If String.IsNullOrEmpty(FGXCode) Then
            Toast.ShowError("工序代码为空", -1, True)
            Exit Sub
        End If
        Dim FXLH As String = vsContent3.Txt("FNumber")
        If String.IsNullOrEmpty(FXLH) Then
            Toast.ShowError("序列号为空", -1, True)
            Exit Sub
        End If

        Dim BillNo As String = MyEnv.oConn.ExecuteScalar(String.Format("select FBillNo from ICMakeFlow where FInterID={0}", FInterID))

        ' Detail rows are matched on bill id, process code and serial number; the t_gxtime rows
        ' below use the bill number instead.
        MyEnv.oConn.ExecuteNonQuery(String.Format("delete from ICMakeFlowEntryMX where FInterID={0} and FItemIDNumber='{1}' and FXLH='{2}'", FInterID, Replace(FGXCode, "'", "''"), Replace(FXLH, "'", "''")))
        MyEnv.oConn.ExecuteNonQuery(String.Format("delete from t_gxtime where FBillNo='{0}' and FGXCode='{1}' and FXLH='{2}'", Replace(BillNo, "'", "''"), Replace(FGXCode, "'", "''"), Replace(FXLH, "'", "''")))
        UpdateMakeFlowEntry(MyEnv, FInterID)

        ' Refreshes the stepEnd grid so the deleted serial number disappears.
        stepEnd.LoadXLHGXData() '更新是汇显示
    End Sub

#End Region


#Region "标准流程录入"

    ''' <summary>
    ''' Saves one record through stepStart for each selected employee row, using the current
    ''' ActionMode and the process text from cmb_gx. Through On Error GoTo, any runtime error stops
    ''' the remaining rows and shows its description.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        On Error GoTo Error_Handle
        Dim idxFNumber As Integer = vsContent.GetColOrder("FNumber")
        Dim idxFGXCode As Integer = vsContent.GetColOrder("FGXCode")
        Dim idxFSel As Integer = vsContent.GetColOrder("FSel")
        Dim iRowCount As Integer = vsContent.MaxRows
        For i = 1 To iRowCount
            vsContent.Row = i
            Dim FNumber = vsContent.Txt(idxFNumber)
            Dim FGXCode As String = vsContent.Txt(idxFGXCode)
            Dim FSel As Integer = vsContent.Int(idxFSel)
            ' Unselected rows are skipped before any validation, so they never raise messages.
            If FSel <> 1 Then Continue For
            '判断是否保存内容数据
            If Trim(Replace(FNumber, vbCrLf, "")) = "" Then
                Toast.ShowError(txt_BillNoToGX, "职员代码为空")
                Continue For
            End If
            Dim confirmData As New T_GxTimeHB
            ' A missing Tag ends the whole loop, while a bad row only skips that row.
            If txt_BillNoToGX.Tag Is Nothing Then
                Toast.ShowError(txt_BillNoToGX, "全程订单号为空")
                Exit Sub
            End If
            If String.IsNullOrEmpty(FGXCode) Then
                Toast.ShowError("工序代码为空")
                Continue For
            End If
            confirmData.FGXCode = FGXCode

            Dim BillNo As String = txt_BillNoToGX.Tag

            Dim dtMake = MyEnv.oConn.Execute("select FQtyTL,FInterID from icmakeflow where FBillNo = '" & Replace(BillNo, "'", "''") & "'")
            If dtMake.Rows.Count > 0 Then
                Dim drMake = dtMake.Rows(0)
                Dim fQty = DblD(drMake, 0)
                ' The planned quantity is passed as 0 here, unlike Button1, which passes FQtyTL.
                confirmData.FQtyJH = 0
                ' A detail object with FQtyLP 0 is attached only in Complete mode.
                If ActionMode = EGxState.Complete Then
                    confirmData.ToMX = New T_GxTimeHB.ConfirmData
                    confirmData.ToMX.FQtyLP = 0
                End If
                Dim trowNo As Integer = stepStart.ScanEmpSaveOne(ActionMode, cmb_gx.Text, Nothing, FNumber, txtEmpCode.Text, cmb_gx.Text, textFQtyDD.Text, Nothing, True, confirmData)

            Else
                Toast.ShowError(txt_BillNoToGX, "全程订单号不正确,找不到工单")
                Exit Sub
            End If
        Next
        ' The grid is reloaded even when every row was skipped.
        stepStart.LoadEmpGXData()

        ' Return keeps the normal path from falling into the Error_Handle label.
        Return
Error_Handle:
        MsgBox(Err.Description, , "信息提示")
    End Sub

    ''' <summary>
    ''' Enter only normalizes the scanned text, keeping the part after the first '@'. "ABC@123"
    ''' becomes "123", while "ABC@" stays unchanged because nothing follows the '@'. Button1 does
    ''' the saving.
    ''' </summary>
    Private Sub txt_FQtyBLP3_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FQtyBLP3.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim txt = DirectCast(sender, TextBox)
            Dim scanText As String = Trim(Replace(txt.Text, vbCrLf, ""))

            If String.IsNullOrEmpty(scanText) Then Exit Sub

            Dim atIdx = scanText.IndexOf("@"c)
            If atIdx > -1 AndAlso scanText.Length > atIdx + 1 Then scanText = scanText.Substring(atIdx + 1)
            txt.Text = scanText

        End If
    End Sub
#End Region
    Partial Friend Class EntryStepHB
        ''' <summary>
        ''' The owning form, used in InitForm for its size and Frame1 position.
        ''' </summary>
        Private parent As frmBillJXCEntryDTHB
        Friend vsContent As AxFPUSpreadADO.AxfpSpread
        Private _GridMenuStrip As BFO.Ctl.GridContextMenuStrip
        Public Const C_Left_4 As Integer = 4
        Private Const C_Interval_Step_10 As Integer = 10
        ''' <summary>
        ''' The grid's MouseDown is subscribed here, so the context menu works from construction on.
        ''' </summary>
        Public Sub New(ByRef parent As frmBillJXCEntryDTHB, ByRef vsContent As AxFPUSpreadADO.AxfpSpread)
            Me.parent = parent
            Me.vsContent = vsContent
            AddHandler CType(vsContent, Control).MouseDown, AddressOf vsContent_MouseDownEvent
        End Sub

        ''' <summary>
        ''' On right-click, the menu is created on first use and then reused. Its row action writes
        ''' vectors back into this grid through SetGridRowsData.
        ''' </summary>
        Private Sub vsContent_MouseDownEvent(sender As Object, e As MouseEventArgs)
            If e.Button = MouseButtons.Right Then
                If _GridMenuStrip Is Nothing Then
                    Dim SetRowsDataAct As Action(Of BFO.Vector) = Sub(oVect)
                                                                      DBGridUtil.SetGridRowsData(vsContent, oVect, True)
                                                                  End Sub
                    _GridMenuStrip = New BFO.Ctl.GridContextMenuStrip(vsContent, Nothing, SetRowsDataAct)
                End If
                _GridMenuStrip.Show(e.X, e.Y)
            End If
        End Sub

        ''' <summary>
        ''' 取消完工
        ''' </summary>
        ''' <param name="vsContent"></param>
        ''' <param name="FID"></param>
        ''' <param name="FIDWG"></param>
        ''' <returns></returns>
        Public Function CancelComplete(vsContent As AxFPUSpreadADO.AxfpSpread, FID As Integer, FIDWG As Integer) As Integer
            '取消完工
            Dim effectedRows As Integer = 0

            ' With FIDWG at 0 or below, nothing is changed and 0 is returned. Otherwise it returns
            ' the sum of rows affected by the delete and the update.
            If FIDWG > 0 Then
                '删除完工数据，清楚完工单号
                effectedRows += PrileRia.Tbl.ICMakeFlowEntryMX.DeleteOne(FIDWG)
                ' Clears FIDWG on every t_gxtime row that pointed at the deleted completion row.
                effectedRows += GetDBConn.ExecuteNonQuery(String.Format("update t_gxtime set FIDWG = '' where FIDWG ={0}", FIDWG))
            End If
            Return effectedRows
        End Function

#Region "初始化面板"

        Private picttop, Panel_update, Panel_foot As Panel
        Private txtscan As TextBox
        Private _init_top As Integer = -1
        ''' <summary>
        ''' Sizes the panel as one of three columns: width = (parent.Width − 8 − 20 − 18) / 3. For a
        ''' parent width of 1000 that gives 318. Left = (318 + 10) × partIndex + 4, so parts 0, 1
        ''' and 2 start at 4, 332 and 660.
        ''' </summary>
        Public Sub InitForm(picttop As Panel, txtscan As TextBox, vsContent As AxFPUSpreadADO.AxfpSpread, Panel_update As Panel, Panel_foot As Panel, partIndex As Integer)
            ' A missing scan box or update panel is replaced by an unattached control, so
            ' Panel_update_Resize can still read positions.
            If txtscan Is Nothing Then txtscan = New TextBox
            If Panel_update Is Nothing Then Panel_update = New Panel
            Dim iColCount As Integer = 3 '列
            Dim w = CInt(((parent.Width - (C_Left_4 * 2) - 20) - 18) / iColCount)
            picttop.Width = w

            ' Fills the client area below Frame1, less an 8-pixel margin.
            picttop.Height = parent.ClientSize.Height - parent.Frame1.Height - parent.Frame1.Top - 8

            picttop.Left = (w + C_Interval_Step_10) * partIndex + C_Left_4
            ' The first top seen by this instance is remembered, and part 1 is reset to it on each
            ' later call.
            If _init_top = -1 Then _init_top = picttop.Top
            If partIndex = 1 Then picttop.Top = _init_top


            txtscan.Location = New Drawing.Point(0, 0)
            txtscan.Width = picttop.Width

            Me.picttop = picttop
            Me.txtscan = txtscan
            Me.vsContent = vsContent
            Me.Panel_update = Panel_update
            Me.Panel_foot = Panel_foot
            '刷新控件大小
            Panel_update_Resize(False)
        End Sub

        ''' <summary>
        ''' 重置解耦控件位置大小
        ''' </summary>
        ''' <param name="setSel"></param>
        Friend Sub Panel_update_Resize(ByVal setSel As Boolean)

            ' Places the grid directly under Panel_update, at the scan box's width. Its height
            ' fills the panel down to the footer, less 4. This needs the fields set by InitForm.
            vsContent.Location = New Drawing.Point(txtscan.Left, Panel_update.Top + Panel_update.Height)
            vsContent.Width = txtscan.Width
            vsContent.Height = picttop.Height - vsContent.Top - Panel_foot.Height - C_Left_4
        End Sub

#End Region
#Region "获取主管职员代码(指定职员的部门主管)"
        ''' <summary>
        ''' Builds a SQL condition on alias t1. If the employee is recorded as manager of any
        ''' department, the condition lists every employee of those departments, for example
        ''' "t1.FEmpCode in ('A','B')". Otherwise it matches only the given code.
        ''' </summary>
        Private Function GetLeaderEmpNumber(txtEmpCode As String) As String
            Dim iEmpItemID As Integer = MyEnv.oConn.ExecuteScalar($"select FItemID from t_emp where FNumber = '{Replace(txtEmpCode, "'", "''")}'")
            Dim sqlTxt = $"select FItemID from t_Department where fmanager = {iEmpItemID}"
            Dim dtDepartment = MyEnv.oConn.Execute(sqlTxt)
            If dtDepartment.Rows.Count > 0 Then
                Dim cEmpCodeList = New List(Of String)
                For Each drDepart As DataRow In dtDepartment.Rows
                    ' Department employees are collected across all departments managed by this
                    ' employee, and each code has its quotes doubled.
                    Dim dtEmp = MyEnv.oConn.Execute($"select FNumber from t_Emp where FDepartmentID = {IntD(drDepart, 0)}")
                    For Each drEmp As DataRow In dtEmp.Rows
                        cEmpCodeList.Add($"'{Replace(TxtD(drEmp, 0), "'", "''")}'")
                    Next
                Next
                If cEmpCodeList.Count > 0 Then
                    Return $"t1.FEmpCode in ({String.Join(",", cEmpCodeList)})"
                Else
                    ' Reached when the managed departments have no employees, falling back to the
                    ' employee's own code.
                    Return $"t1.FEmpCode ='{Replace(txtEmpCode, "'", "''")}'"
                End If
            Else
                Return $"t1.FEmpCode ='{Replace(txtEmpCode, "'", "''")}'"
            End If

        End Function

#End Region

        Private nextGxThread As Threading.Thread

        Private FAction As EGxState
    End Class

End Class
