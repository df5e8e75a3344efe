' Loads and records work-process timing for the flow bill whose number is held in the parent
' form's txt_BillNoToGX.Tag. Two loaders fill the vsContent grid: one from T_GxTime action rows
' and one from icmakeflowentrymx serial rows. Each is narrowed by the cmb_gx process selection and
' by the txtss search text, which is applied as an ADO recordset filter. IsBillNo turns a scanned
' code into an MKFL bill number and spreads its slash-separated parts over a T_GxTimeHB item.
' ScanEmpSaveOne takes a scanned employee code, resolves the process, checks earlier processes and
' saves through _SaveOne, then on completion runs confirmation and optional bill generation.
' CheckNextGxComplete hands a query for the next process's start records to a worker thread kept
' in nextGxThread.
Partial Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form


    Partial Class EntryStepHB

        ''' <summary>
        ''' Shows the T_GxTime rows of the bill that have FIsLast = 1 and an empty FXLH, with
        ''' FAction 1, 2 and 3 turned into start, pause and complete labels, and places the cursor
        ''' on the FSel column of the last row.
        ''' </summary>
        Public Sub LoadEmpGXData()
            Dim sSS As String, sEmpCode As String
            sSS = parent.txtss.Text
            sEmpCode = parent.txtEmpCode.Text
            Dim FBillNo As String
            ' Tag is checked for Nothing before the cast and the cast value for empty, so a
            ' never-set and a cleared bill number both stop with the same error toast.
            If parent.txt_BillNoToGX.Tag Is Nothing Then
                BFO.Toast.ShowError("全程订单号为空", 5000, True)
                Return
            End If
            FBillNo = CType(parent.txt_BillNoToGX.Tag, String)

            If String.IsNullOrEmpty(FBillNo) Then
                BFO.Toast.ShowError("全程订单号为空", 5000, True)
                Return
            End If
            Dim sGxCode As String = String.Empty
            ' The process condition is added only when the combo has a real selection, with single
            ' quotes doubled because it is spliced into the SQL text; with no selection {1} is
            ' empty and all processes load.
            If parent.cmb_gx.SelectedIndex > -1 AndAlso Not parent.cmb_gx.SelectedItem Is Nothing Then
                Dim oItemGx As BFO.Item(Of String) = parent.cmb_gx.SelectedItem
                sGxCode = String.Format("and t1.FGXCode='{0}'", oItemGx.Value.Replace("'", "''"))
            End If

            Dim f As String = String.Empty
            Dim sSQL As String = String.Format("select t1.FEmpCode as FNumber,te.FName as FName,te.FNum1 as FRate,t1.FID,t1.FIDWG,t1.FGXCode,tic.FName as FGXName,t1.FBillNo,
 t1.FAction,
case t1.FAction 
when 1 then '启动'
when 2 then '暂停'
when 3 then '完工'
end as FActionName,
t1.FActionTime as FTime
from T_GxTime t1 
inner join t_emp te on te.FNumber = t1.FEmpCode
inner join t_icitem tic on tic.FNumber=t1.FGXCode
where 1=1 and t1.FBillNo = '{0}' and t1.FIsLast = 1 and isnull(t1.FXLH,'')='' {1}
order by t1.FID", FBillNo.Replace("'", "''"), sGxCode)
            ' Appends the statement and a dashed separator to the existing FLastExeSql text, so
            ' earlier statements are kept rather than overwritten.
            MyEnv.oDictSysICProp.Item("FLastExeSql") = MyEnv.oDictSysICProp.Txt("FLastExeSql") & sSQL & vbCrLf & "---------------------" & vbCrLf

            Dim rs As ADODB.Recordset = GetDBConn.Execute(sSQL)
            ' Client-side search: for each text-typed column of the result that also exists in the
            ' grid (GetColOrder > 0), a like '%text%' clause on the ValidLike form of the search
            ' text is OR-ed into one ADO Filter; numeric and date columns are not searched.
            If sSS <> "" Then
                For Each fld As ADODB.Field In rs.Fields
                    Select Case fld.Type
                        Case ADODB.DataTypeEnum.adBinary, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adWChar, _
                             ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar, _
                             ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar
                            If GetColOrder(vsContent, fld.Name) > 0 Then
                                f += " or  " & fld.Name & " like '%" & ADODB.Recordset.ValidLike(sSS) & "%'"
                            End If
                        Case Else
                            '其他的不搜索。
                    End Select
                Next

                ' Each clause starts with " or  " (five characters), so Mid(f, 5) drops the
                ' leading " or" and keeps a space, e.g. " or  FName like '%a%' or  FGXName like
                ' '%a%'" becomes " FName like '%a%' or  FGXName like '%a%'". With no matching
                ' columns no filter is set and every row shows.
                If f <> "" Then
                    rs.Filter = Mid(f, 5)
                End If
            End If
            ' The recordset is read into a vector before Dispose, and the grid is filled from that
            ' vector.
            Dim vs As BFO.Vector = BFO.DBUtil.PackageRecordset(rs, Nothing)
            rs.Dispose()
            BFO.DBGridUtil.SetGridRowsData(vsContent, vs, True)
            vsContent.SetActiveCell(vsContent.GetColOrder("FSel"), vsContent.MaxRows)
        End Sub

        ''' <summary>
        ''' Loads serial-number rows of icmakeflowentrymx for the bill into this step's grid: the
        ''' grid named vsContent2 gets rows with FQtyLP &gt; 0, any other grid gets rows with
        ''' FQtyBLP &gt; 0. The row count then goes to TextBox1 or TextBox2 respectively.
        ''' </summary>
        Public Sub LoadXLHGXData()
            Dim isHFData As Boolean
            If vsContent.Name = "vsContent2" Then
                isHFData = True
            Else
                isHFData = False
            End If

            Dim sSS As String, sEmpCode As String
            sSS = parent.txtss.Text
            sEmpCode = parent.txtEmpCode.Text
            Dim FBillNo As String
            If parent.txt_BillNoToGX.Tag Is Nothing Then
                BFO.Toast.ShowError("全程订单号为空", 5000, True)
                Return
            End If
            FBillNo = CType(parent.txt_BillNoToGX.Tag, String)
            If String.IsNullOrEmpty(FBillNo) Then
                BFO.Toast.ShowError("全程订单号为空", 5000, True)
                Return
            End If
            ' The bill number is first resolved to its FInterID in icmakeflow; a value below 1
            ' stops loading with an error toast.
            Dim FInterID As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select FInterID from icmakeflow where FBillNo = '{0}'", FBillNo.Replace("'", "''"))))
            If FInterID < 1 Then
                BFO.Toast.ShowError("找不到该订单号，请确认订单号是否正确", 5000, True)
                Return
            End If

            Dim sGxCode As String = String.Empty
            If parent.cmb_gx.SelectedIndex > -1 AndAlso Not parent.cmb_gx.SelectedItem Is Nothing Then
                Dim oItemGx As BFO.Item(Of String) = parent.cmb_gx.SelectedItem
                ' In this table the process code is FItemIDNumber, which the select returns under
                ' the alias FGXCode.
                sGxCode = String.Format("and t1.FItemIDNumber='{0}'", oItemGx.Value.Replace("'", "''"))
            End If

            Dim f As String = String.Empty
            Dim sSQL As String = String.Format("select t1.FXLH as FNumber,t1.FBLYY as FReason,t1.FInterID,t1.FItemIDNumber as FGXCode,t1.FDateED as FTime
from icmakeflowentrymx t1 
where 1=1 and t1.FInterID = {0} {1} {2}
order by t1.FID", FInterID, If(isHFData, "and FQtyLP>0", "and FQtyBLP>0"), sGxCode)
            MyEnv.oDictSysICProp.Item("FLastExeSql") = MyEnv.oDictSysICProp.Txt("FLastExeSql") & sSQL & vbCrLf & "---------------------" & vbCrLf

            Dim rs As ADODB.Recordset = GetDBConn.Execute(sSQL)
            ' Same search filter as in LoadEmpGXData: OR-ed like clauses over text columns present
            ' in the grid, with Mid(f, 5) removing the first " or".
            If sSS <> "" Then
                For Each fld As ADODB.Field In rs.Fields
                    Select Case fld.Type
                        Case ADODB.DataTypeEnum.adBinary, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adWChar,
                             ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adLongVarChar,
                             ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adLongVarWChar
                            If GetColOrder(vsContent, fld.Name) > 0 Then
                                f += " or  " & fld.Name & " like '%" & ADODB.Recordset.ValidLike(sSS) & "%'"
                            End If
                        Case Else
                            '其他的不搜索。
                    End Select
                Next

                If f <> "" Then
                    rs.Filter = Mid(f, 5)
                End If
            End If
            Dim vs As BFO.Vector = BFO.DBUtil.PackageRecordset(rs, Nothing)
            rs.Dispose()
            BFO.DBGridUtil.SetGridRowsData(vsContent, vs, True)
            ' The cursor lands on FGXCode of the last row, and the loaded count is written to the
            ' counter box that matches the grid.
            vsContent.SetActiveCell(vsContent.GetColOrder("FGXCode"), vsContent.MaxRows)
            If isHFData Then
                parent.TextBox1.Text = vsContent.MaxRows.ToString
            Else
                parent.TextBox2.Text = vsContent.MaxRows.ToString
            End If
        End Sub

        ''' <summary>
        ''' Collects the FBillNo of every data row into one OR list and builds a query for start
        ''' actions (EGxState.Start) recorded against gx.nextGx for those bills. The query and row
        ''' reader are stored on gx, and checkThreadComplete runs it on a new above-normal-priority
        ''' thread.
        ''' </summary>
        Private Sub CheckNextGxComplete(ByVal gx As T_Gx, ByVal r As BFO.DBGridUtil.RowReader)
            ' With no data rows the OR list would be empty and the where clause would end in "and
            ' ()", so nothing is queried.
            If vsContent.DataRowCnt = 0 Then
                Return
            End If
            Dim oSB As New Text.StringBuilder
            ' The column index is looked up once and the reader is moved from row 1 to DataRowCnt;
            ' two rows holding A and B give " FBillNo='A' or  FBillNo='B'".
            Dim iFBillNo As Integer = r.GetColOrder("FBillNo")
            For i As Integer = 1 To vsContent.DataRowCnt
                r.Row = i
                If oSB.Length > 0 Then
                    oSB.Append(" or ")
                End If
                oSB.AppendFormat(" FBillNo='{0}'", r.Txt(iFBillNo).Replace("'", "''"))
            Next
            Dim sSQl As String = String.Format("select FBillNo,FSubGroup,FSeqNo,FEntryText3,tem.FName as FEmpName,FActionTime from T_GxTime t1 left join t_emp tem on t1.FEmpCode=tem.Fnumber where t1.FGXCode = '{0}' and FAction = {1} and ({2})", gx.nextGx.Value.Replace("'", "''"), CInt(EGxState.Start), oSB)
            gx.r = r
            gx.strSQL = sSQl
            ' The thread reference is kept in nextGxThread, and each call replaces it with a new
            ' thread.
            nextGxThread = New System.Threading.Thread(AddressOf checkThreadComplete)
            nextGxThread.Priority = Threading.ThreadPriority.AboveNormal
            nextGxThread.Start(gx)
        End Sub
        ''' <summary>
        ''' Runs on the worker thread: executes gx.strSQL, returns when no start record exists, and
        ''' otherwise passes a callback to BFO.ThreadUtil.Invoke with parent.vsContent3.
        ''' </summary>
        Private Sub checkThreadComplete(ByVal obj As Object)
            Dim gx As T_Gx = obj
            Dim DataTable1 As System.Data.DataTable = BFO.DBUtil.GetDataTable(GetDBConn, gx.strSQL)
            If DataTable1.Rows.Count = 0 Then
                Return
            End If
            BFO.ThreadUtil.Invoke(parent.vsContent3, Sub()

                                                     End Sub)

        End Sub

        ''' <summary>
        ''' Turns a scanned code into a flow bill number through the ByRef FBillNo and fills
        ''' timeItem from its parts; when the result is not an MKFL bill it returns False and clears
        ''' FBillNo.
        ''' </summary>
        Private Function IsBillNo(ByRef FBillNo As String, ByVal timeItem As T_GxTimeHB) As Boolean
            ' A code that is not "MKFL" (case-insensitive) followed by at least one more character
            ' is looked up as lot text. The first ICMakeFlow bill linked through an
            ' ICStockBillEntryLotNo row of FTranType 99 whose FTxt2 equals the code replaces it.
            ' If none is found, the input is kept and fails the next test.
            If Not (FBillNo.StartsWith("MKFL", StringComparison.CurrentCultureIgnoreCase) And FBillNo.Length > "MKFL".Length) Then
                Dim s As String = CStr(BFO.DBUtil.GetFieldValue(GetDBConn, "select top 1 v1.FBillNo from ICStockBillEntryLotNo t1 inner join ICMakeFlow v1 on t1.FInterID = v1.FInterID where t1.FTranType =99 and t1.FTxt2='" & FBillNo.Replace("'", "''") & "' "))
                If s <> "" Then
                    FBillNo = s
                End If
            End If

            If FBillNo.StartsWith("MKFL", StringComparison.CurrentCultureIgnoreCase) And FBillNo.Length > "MKFL".Length Then
                ' Slash-separated parts map in order to bill, FGXCode, FJTNumber, FSubGroup,
                ' FSeqNo and FEntryText3, and parts past the sixth are ignored. Missing trailing
                ' parts leave those fields untouched, e.g. "MKFL01/G1/J2" sets FBillNo MKFL01,
                ' FGXCode G1 and FJTNumber J2. A code without a slash passes unchanged.
                Dim strs As String() = FBillNo.Split("/"c)
                Dim partCount As Integer = strs.GetLength(0)
                If partCount > 1 Then
                    FBillNo = strs(0)
                    timeItem.FGXCode = strs(1)
                    If partCount > 2 Then
                        timeItem.FJTNumber = strs(2)
                        If partCount > 3 Then
                            timeItem.FSubGroup = strs(3)
                            If partCount > 4 Then
                                timeItem.FSeqNo = strs(4)
                                If partCount > 5 Then
                                    timeItem.FEntryText3 = strs(5)
                                End If
                            End If
                        End If
                    End If
                End If
                Return True
            Else
                PlayWavSound(PlayWavTag.撤销)
                BFO.Toast.ShowError("请输入由MKFL开头的工序流程单号", 5000, True)
                FBillNo = String.Empty
                Return False
            End If
        End Function

        ''' <summary>
        ''' Records one scan as a FAction step (start, pause or complete) on the bill in
        ''' txt_BillNoToGX.Tag. It returns True once _SaveOne has run, unless completion
        ''' confirmation then fails; every earlier failure returns False without saving.
        ''' </summary>
        Public Function ScanEmpSaveOne(ByVal FAction As EGxState, ByVal cmb_gx As String, ByVal QD As String,
                                       ByVal txtscanzj As String, ByVal FEmpCode As String, ByVal lblGXName As String,
                                       ByVal lbl_FQtyDD As String, ByVal ce As String,
                                       Optional ByVal IsBatchAuto As Boolean = False,
                                       Optional ByVal timeItem As T_GxTimeHB = Nothing) As Boolean

            ' FAction is stored on the instance as well as used locally below.
            Me.FAction = FAction

            Dim Rlt As Boolean = False

            txtscanzj = txtscanzj.Trim()

            If timeItem Is Nothing Then
                timeItem = New T_GxTimeHB
            End If
            ' The employee code always comes from the trimmed scan text, replacing whatever was
            ' passed as FEmpCode.
            FEmpCode = txtscanzj
            If String.IsNullOrWhiteSpace(FEmpCode) Then
                PlayWavSound(PlayWavTag.撤销)
                BFO.Toast.ShowError("扫描不能为空", 1500, True)
                Return False
            End If

            If parent.txt_BillNoToGX.Tag Is Nothing Then

                BFO.Toast.ShowError(parent.txt_BillNoToGX, "请先输入全程订单号", 1500, True)
                Return False
            End If

            timeItem.FBillNo = CType(parent.txt_BillNoToGX.Tag, String)
            ' Checks only that the bill exists in icmakeflow before anything else is resolved.
            Dim dt As DataTable = MyEnv.oConn.Execute(String.Format("select FUPC from icmakeflow where FBillNo='{0}'", timeItem.FBillNo.Replace("'", "''")))
            If dt.Rows.Count < 1 Then
                BFO.Toast.ShowError(parent.txt_BillNoToGX, "订单不存在", 1500, True)
                Return False
            End If
            timeItem.FEmpCode = FEmpCode

            ' A process already set on timeItem is kept; only a Nothing FGXCode takes the combo
            ' selection, while an empty string falls through to the lookup below.
            If timeItem.FGXCode Is Nothing And parent.cmb_gx.SelectedIndex >= 0 Then
                '没有自动的，则取选择框中的

                Dim oItem As BFO.Item(Of String) = parent.cmb_gx.SelectedItem
                timeItem.FGXCode = oItem.Value
            End If

            '条码解析过程中，只取了工序，没有取时间信息，
            If String.IsNullOrEmpty(timeItem.FGXCode) OrElse (T_GxTimeHB.IsMulti_By_FSubGroup_FSeqNo AndAlso (String.IsNullOrEmpty(timeItem.FSubGroup) OrElse String.IsNullOrEmpty(timeItem.FSeqNo))) Then
                ' Reached when the process is still empty or, with
                ' T_GxTimeHB.IsMulti_By_FSubGroup_FSeqNo set, the group or sequence is missing.
                ' The combo's code is passed to the lookup next to the item's own current values.
                Dim FGXCode As String = String.Empty
                If parent.cmb_gx.SelectedIndex >= 0 Then
                    Dim oItemGx As BFO.Item(Of String) = parent.cmb_gx.SelectedItem
                    FGXCode = oItemGx.Value
                End If
                Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, FGXCode,
                                                              timeItem.FJTNumber, timeItem.FSubGroup, timeItem.FSeqNo, timeItem.FEntryText3)
            End If

            ' After the lookup an empty process code stops the scan, so the block below always
            ' works with a process code.
            If String.IsNullOrEmpty(timeItem.FGXCode) Then
                PlayWavSound(PlayWavTag.撤销)
                BFO.Toast.ShowError(parent.cmb_gx, "未找到可以的工序，请先为职员配置默认工序代码或直接指定", 1500, True)
                Return False
            End If

            If Not timeItem.FGXCode Is Nothing Then
                '总明细
                Dim icmakeflow As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)

                ' The bill's entry for this process supplies the process name and the FQtyJH and
                ' FQtyLP quantities; no entry means the bill has no such process.
                Dim entry As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(icmakeflow.FInterID, timeItem.FGXCode)


                If entry Is Nothing Then
                    PlayWavSound(PlayWavTag.撤销)
                    Dim ss As String = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
                    ' Batch scans report through a timed toast, while single scans get a modal
                    ' result dialog.
                    If IsBatchAuto Then
                        BFO.Toast.ShowError(ss, 5000, True)
                    Else
                        BFO.FrmRlt.ShowDialog(ss, False, MessageBoxIcon.None)
                    End If

                    Return False

                End If

                Dim iRowIndex As Integer = -1

                ' _CheckPrevUncompleted gates the whole save; when it returns False nothing is
                ' written and the method returns False.
                If _CheckPrevUncompleted(txtscanzj, timeItem, entry.Gx.FGXName, timeItem.FJTNumber, iRowIndex, 0, IsBatchAuto) Then
                    lblGXName = entry.Gx.FGXName
                    lbl_FQtyDD = icmakeflow.FQtyDD
                    ' dtNow comes from the database server clock and is the time passed to
                    ' _SaveOne and ConfirmCompleted.
                    Dim dtNow As DateTime = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
                    Dim oEmp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
                    ' The machine number defaults to the employee's own FJTNumber only when none
                    ' was parsed or looked up, and the result of Check_Emp_Next_FJTNumber then
                    ' replaces it for this action.
                    If timeItem.FJTNumber Is Nothing Then
                        timeItem.FJTNumber = oEmp.FJTNumber
                    End If
                    timeItem.FJTNumber = Me.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, FAction)

                    If FAction = EGxState.Complete Then
                        ' On completion the item is checked against a fresh database time for zero
                        ' recorded hours; only a warning is shown and the save still goes ahead.
                        Dim isErrTimeFinish As Boolean = timeItem.IsZeroHour_GxHour_FHourSJ(BFO.DBUtil.GetDBDateTime(MyEnv.oConn))
                        If isErrTimeFinish Then
                            BFO.Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)
                        End If
                    Else
                        ' For a start or pause of the process named in FGXSMOpenGXLLSGX, the
                        ' bill's linked plan entry (FMOInterID, FMOEntryID) is read and ShowBackLL
                        ' is opened for it. If either ID is not positive, only a warning appears.
                        If Not String.IsNullOrEmpty(MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")) Then
                            If timeItem.FGXCode = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX") AndAlso Not String.IsNullOrEmpty(timeItem.FBillNo) Then
                                dt = MyEnv.oConn.Execute(String.Format("select FMOInterID,FMOEntryID,FInterID from icmakeflow where FBillNo='{0}'", timeItem.FBillNo.Replace("'", "''")))
                                If dt.Rows.Count > 0 Then

                                    Dim dr As DataRow = dt.Rows(0)
                                    Dim FMOInterID As Integer = IntD(dr, 0)
                                    Dim FMOEntryID As Integer = IntD(dr, 1)
                                    Dim FInterID As Integer = IntD(dr, 2)

                                    If FMOInterID > 0 AndAlso FMOEntryID > 0 Then
                                        JYPublicBase.TOPERP.modNewBillFunc.ShowBackLL(MyEnv, FMOInterID, FMOEntryID)
                                    Else
                                        BFO.Toast.ShowWarning("没有关联计划单", 4000, True)
                                    End If

                                End If
                            End If
                        End If
                    End If

                    Dim TodoQty As Double = 0.0
                    Dim gxItemMX As T_GxTimeHB = timeItem.GetPrevGxCompleteItem

                    If Not gxItemMX Is Nothing Then
                        If FAction = EGxState.Start Then
                            TodoQty = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(gxItemMX.FIDWG)
                        End If
                    Else
                        TodoQty = Math.Max(entry.FQtyJH - entry.FQtyLP, 0)
                    End If


                    Dim Rs As BFO.Dictionary


                    ' The save runs before completion confirmation, so a failing ConfirmCompleted
                    ' below returns False after _SaveOne has already written.
                    Rs = _SaveOne(vsContent, Nothing, 0, Nothing, timeItem, oEmp, entry.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo, CDbl(timeItem.FQtyJH), dtNow)

                    Rlt = True

                    '完工确认
                    If FAction = EGxState.Complete Then
                        ' With FGxTimeCompletedConfirm set nothing more happens here and Rlt stays
                        ' True.
                        If T_GxTimeHB.FGxTimeCompletedConfirm Then

                        Else

                            Dim confirmPWNo As Tbl.ICMakeFlowEntryMX
                            ' ConfirmCompleted returning Nothing turns the result into False and
                            ' skips the receipt bill and the success sound.
                            confirmPWNo = Me.ConfirmCompleted(entry, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, dtNow, -1)
                            If Not confirmPWNo Is Nothing Then
                                ' When the completed process equals FGXSMOpenGXRKSGX, a production
                                ' receipt bill is generated from the flow bill's FInterID. If the
                                ' bill type appears in brackets in FGenBillShowBillEditList, the
                                ' new bill opens for editing; otherwise the bill list opens
                                ' filtered to its FInterID.
                                If Not String.IsNullOrEmpty(MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")) Then
                                    If timeItem.FGXCode = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX") AndAlso Not String.IsNullOrEmpty(timeItem.FBillNo) Then
                                        dt = MyEnv.oConn.Execute(String.Format("select FInterID from icmakeflow where FBillNo='{0}'", timeItem.FBillNo.Replace("'", "''")))
                                        If dt.Rows.Count > 0 Then
                                            Dim dr As DataRow = dt.Rows(0)
                                            Dim FInterID As Integer = IntD(dr, 0)
                                            Dim bd As BFO.Dictionary = New BFO.Dictionary
                                            Dim newFInterID As Int32 = JYPublicBase.TOPERP.modGenBill.GenBillDataBy99(MyEnv, FInterID, 0, "", BillTypes.bt_rkd_生产入库单, bd, False)
                                            If newFInterID > 0 Then
                                                If InStr(1, MyEnv.oDictSysICProp.Txt("FGenBillShowBillEditList"), "[" & BillTypes.bt_rkd_生产入库单 & "]") > 0 Then
                                                    JYPublicBase.TOPERP.modNewBillFunc.ShowBillA(parent, BillTypes.bt_rkd_生产入库单, newFInterID, 0, 0, Nothing, Nothing)
                                                Else
                                                    Dim parameter As BFO.Dictionary = Nothing
                                                    Dim getter As BFO.Dictionary = Nothing
                                                    JYPublicBase.TOPERP.modNewBillFunc.ShowBillListA(parent, BillTypes.bt_rkd_生产入库单, "v1.finterid=" & newFInterID, parameter, getter)
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                                PlayWavSound(PlayWavTag.红包)
                            Else
                                Rlt = False
                            End If

                        End If
                    Else
                        ' A start also restarts the parent's office-work timer; start and pause
                        ' both end with the bell sound.
                        If FAction = EGxState.Start Then
                            parent.ReStartTimer_OfficeWork(True)
                        End If
                        PlayWavSound(PlayWavTag.铃)
                    End If
                End If
            End If

            Return Rlt
        End Function
    End Class
End Class
