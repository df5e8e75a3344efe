' Turns one scanned text into a start, pause or completion time record for a production flow bill,
' and builds the query behind the per-action lists. ScanSaveOne is the entry point. It first tries
' the text as an employee number. Otherwise IsBillNo parses it as a flow bill, and the process,
' machine, subgroup and sequence are filled from the scan, the form's combos and text boxes, or
' the employee's uncompleted records. _CheckPrevUncompleted then checks the state change before
' _SaveOne and, for completion, ConfirmCompleted write the result. Every method reads the step's
' own FAction value, and optional hooks on parent.g_TOPExFunc_SubFunc can take over or stop
' several stages.
Imports BFO
Imports JYPublicBase
Imports JYPublicBase.TOPERP.modNewBillFunc
Imports JYPublicBase.TOPERP.modGenBill
Partial Class frmBillJXCEntryDTZT
    Inherits Form

    Partial Friend Class EntryStep

        ''' <summary>
        ''' Adds each filter by replacing the "1=1" marker in the report SQL with "1=1 and
        ''' &lt;condition&gt;", which keeps the marker for the next replace. Replace changes every
        ''' "1=1" in the text, so each occurrence gets the condition. ignoreLoad is only ever set to
        ''' True, never cleared, and the query still runs when it is set.
        ''' </summary>
        Friend Function GetRecordset_FAction(FAction As Int32, isUseEmpCode As Boolean, isOnlyUncompleted As Boolean,
                                             ByRef ignoreLoad As Boolean, Optional onlyCount As Boolean = False) As ADODB.Recordset
            Dim dtFrom As Date = parent.FDate1.Value
            Dim dtEnd As Date = parent.FDate2.Value
            Dim FEmpCode As String = parent.txtEmpCode.Text
            Dim FGXCode As String = String.Empty

            ' Base query text is taken from the FRepSql report definition for the form's class
            ' type and list parameters; all filters below are spliced into it.
            Dim strSql As String = modBillFunc.GetDataSqlByIDA(MyEnv, EIDAType.TranTime_CB, parent.m_FClassTypeID, "FRepSql",
                                                               ESqlType.BasicSql, parent.m_oListPara)
            ' Rows are limited to the date pickers' range unless the system property
            ' FGXAutoPauseNotOnlyToday is 1.
            Dim isOnlyToday As Boolean = True
            If MyEnv.oDictSysICProp.Int("FGXAutoPauseNotOnlyToday") = 1 Then
                isOnlyToday = False
            End If
            If isOnlyToday Then
                ' The upper bound is the day after dtEnd, exclusive, so the whole end day counts:
                ' from day 1 to day 3 keeps action times up to just before the start of day 4.
                strSql = Replace(strSql, "1=1", "1=1 and t1.FActionTime >='" & dtFrom &
                                 "' and t1.FActionTime < '" & BFO.DateUtil.AddDay(dtEnd, 1) & "'")
            End If

            Dim list_fempcode As List(Of String) = Nothing
            If isUseEmpCode Then
                ' When the batch box is shown and ticked, the filter covers every employee linked
                ' to the current leader. An empty link list adds no employee filter at all, and
                ' ignoreLoad is left unchanged.
                If parent.chk_rightBatch.Visible And parent.chk_rightBatch.Checked Then
                    list_fempcode = Tbl.T_EmpLink.GetList_FEmpCode_Leader_LinkEmp(parent.currentEmp.FItemID)
                    If list_fempcode.Count > 0 Then
                        strSql = Replace(strSql, "1=1",
                                     String.Format("1=1 and t1.FEmpCode in ({0})", InputUtil.StrJoin(list_fempcode, ",", "'{0}'")))
                    End If
                Else
                    ' Single-employee filter; quotes in the typed code are doubled so the value
                    ' stays inside its SQL literal.
                    If FEmpCode.Length > 0 Then
                        strSql = Replace(strSql, "1=1",
                                         String.Format("1=1 and t1.FEmpCode ='{0}'", Replace(FEmpCode, "'", "''")))
                    Else
                        ' No employee code typed: the caller is told to ignore the load, but the
                        ' SQL below still runs without an employee condition.
                        ignoreLoad = True
                    End If
                End If
            End If
            strSql = Replace(strSql, "1=1", "1=1 and t1.faction=" & FAction)
            ' Only rows flagged FIsLast=1 are kept, on top of the action filter.
            strSql = Replace(strSql, "1=1", "1=1 and t1.FIsLast=1")
            If isOnlyUncompleted Then
                ' Uncompleted means FIDWG is not positive; ScanSaveOne puts the completion detail
                ' FID into a field of the same name when it confirms a completion.
                strSql = Replace(strSql, "1=1", "1=1 and t1.FIDWG <= 0")
            End If
            ' Count mode swaps the select list for count(1). It cuts between the first "select "
            ' and the first "from " after it, then drops everything from the last "order by":
            ' "select a,b from t where 1=1 order by a" becomes "select  count(1) from t where 1=1
            ' ".
            If onlyCount Then
                Dim lower_str As String = strSql.ToLower()
                Dim idx1 As Integer = lower_str.IndexOf("select ")
                Dim idx2 As Integer = lower_str.IndexOf("from ", idx1 + "select ".Length)
                ' If either keyword is missing, the query runs unchanged and returns full rows
                ' rather than a count.
                If idx1 >= 0 And idx2 > 0 Then
                    Dim str_select As String = strSql.Substring(0, idx1 + "select ".Length)
                    Dim str_from As String = strSql.Substring(idx2)
                    strSql = str_select + " count(1) " + str_from
                    Dim idx3 As Integer = strSql.ToLower().LastIndexOf("order by")
                    If idx3 > 0 Then
                        strSql = strSql.Substring(0, idx3)
                    End If
                End If
            End If
            Return GetDBConn().Execute(strSql)
        End Function

        ''' <summary>
        ''' Accepts a flow bill number, or a lot text that maps to one, and splits optional
        ''' slash-separated fields into timeItem. On failure it plays the undo sound, shows an
        ''' error, clears FBillNo and returns False; no timeItem field has been changed by then.
        ''' </summary>
        Private Function IsBillNo(ByRef FBillNo As String, timeItem As Tbl.T_GxTime) As Boolean
            ' Text that does not start with MKFL (any case) followed by at least one more
            ' character is looked up as FTxt2 of a type-99 lot entry, and the linked flow bill
            ' number replaces it.
            If Not (FBillNo.StartsWith("MKFL", StringComparison.CurrentCultureIgnoreCase) And FBillNo.Length > "MKFL".Length) Then
                Dim str_op_result As String = ""
                str_op_result = CStr(DBUtil.GetFieldValue(GetDBConn(), "select top 1 v1.FBillNo from ICStockBillEntryLotNo t1 inner join ICMakeFlow v1 on t1.FInterID = v1.FInterID where t1.FTranType =99 and t1.FTxt2='" & Replace(FBillNo, "'", "''") & "' "))
                ' An empty lookup leaves the text as typed, so the check below then rejects it.
                If str_op_result <> "" Then
                    FBillNo = str_op_result
                End If
            End If
            If FBillNo.StartsWith("MKFL", StringComparison.CurrentCultureIgnoreCase) And FBillNo.Length > "MKFL".Length Then
                ' Field order is bill/process/machine/subgroup/sequence/EntryText3. For example,
                ' "MKFL001/GX10/J2" gives bill MKFL001, FGXCode GX10 and FJTNumber J2, leaving the
                ' other fields as they were. Fields beyond the sixth are ignored.
                Dim vec As String() = FBillNo.Split(New Char() {"/"c})
                Dim vec_count As Int32 = vec.GetLength(0)
                ' Without a slash, the whole text stays the bill number and timeItem is not
                ' touched.
                If (vec_count > 1) Then
                    FBillNo = vec(0)
                    timeItem.FGXCode = vec(1)
                    If (vec_count > 2) Then
                        timeItem.FJTNumber = vec(2)
                        If (vec_count > 3) Then
                            timeItem.FSubGroup = vec(3)
                            If (vec_count > 4) Then
                                timeItem.FSeqNo = vec(4)
                                If (vec_count > 5) Then
                                    timeItem.FEntryText3 = vec(5)
                                End If
                            End If
                        End If
                    End If
                End If
                Return True
            Else
                PlayWavSound(PlayWavTag.撤销)
                Toast.ShowError("请输入由MKFL开头的工序流程单号", 5000, True)
                FBillNo = String.Empty
                Return False
            End If
        End Function

        ''' <summary>
        ''' Fills subgroup, sequence and, for Start only, EntryText3 from the text boxes of the
        ''' current action's tab. It does this only in subgroup/sequence mode, and only for values
        ''' still empty, so anything taken from the scan wins. ScanSaveOne passes timeItem
        ''' properties ByRef, so the chosen values end up in timeItem.
        ''' </summary>
        Private Sub Read_TextBox_FSubGroup_FEntryText3(ByRef FSubGroup As String, ByRef FSeqNo As String, ByRef FEntryText3 As String)
            If Not Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo Then
                Exit Sub
            End If
            Dim txt_FSubGroup As TextBox = Nothing
            Dim txt_FSeqNo As TextBox = Nothing
            ' Each action has its own pair of text boxes; Start additionally owns the EntryText3
            ' box.
            Select Case FAction
                Case EGxState.Start
                    txt_FSubGroup = parent.txt_FSubGroup1
                    txt_FSeqNo = parent.txt_FSeqNo
                    Dim txt_FEntryText3 As TextBox = parent.txt_FEntryText31
                    If String.IsNullOrEmpty(FEntryText3) And txt_FEntryText3.Text.Length > 0 Then
                        FEntryText3 = txt_FEntryText3.Text
                    End If
                Case EGxState.Pause
                    txt_FSubGroup = parent.txt_FSubGroup2
                    txt_FSeqNo = parent.txt_FSeqNo2
                Case EGxState.Complete
                    txt_FSubGroup = parent.txt_FSubGroup3
                    txt_FSeqNo = parent.txt_FSeqNo3
            End Select

            If String.IsNullOrEmpty(FSubGroup) And txt_FSubGroup.Text.Length > 0 Then
                FSubGroup = txt_FSubGroup.Text
            End If

            If String.IsNullOrEmpty(FSeqNo) And txt_FSeqNo.Text.Length > 0 Then
                FSeqNo = txt_FSeqNo.Text
            End If
        End Sub

        ''' <summary>
        ''' Returns True either when the scan was an employee number, which switches the current
        ''' employee and clears the scan text, or when a time record was saved. It returns False
        ''' whenever it stops early. The ByRef strings carry label and text box values back to the
        ''' caller, and txtscanzj is emptied on most exits.
        ''' </summary>
        Public Function ScanSaveOne(ByRef cmb_gx As String, ByRef QD As String, ByRef txtscanzj As String, ByRef FEmpCode As String,
                                    ByRef lblGXName As String, ByRef lbl_FQtyDD As String, ByRef ce As String,
                                    Optional refreshStartPause As Boolean = True,
                                    Optional presetValue As FrmBatchInput.PresetValue = Nothing,
                                    Optional IsBatchAuto As Boolean = False, Optional timeItem As Tbl.T_GxTime = Nothing) As Boolean

            Dim ret_success As Boolean = False
            Dim current_vecUncompletedID As New Vector
            Dim lblEmp As String = ""

            ' Employee numbers are checked before bill numbers, so a scan that matches an employee
            ' never goes on to be treated as a bill.
            txtscanzj = txtscanzj.Trim()
            Dim objTmp As New Tbl.T_Emp(0, txtscanzj, False)
            Dim loadGxTimeDone As Boolean
            If objTmp.LoadOne(MyEnv.oConn) Then
                FEmpCode = objTmp.FNumber
                parent.SetCurrentEmp(FEmpCode)
                txtscanzj = String.Empty
                Return True
            End If

            ' A caller such as batch input may pass a prefilled record; its action is still
            ' overwritten with this step's FAction.
            If timeItem Is Nothing Then
                timeItem = New Tbl.T_GxTime
            End If
            timeItem.FAction = FAction
            Dim FGXName As String = parent.lbl_FGXName.Text
            ' The hook may load the record itself, which sets loadGxTimeDone and skips bill
            ' parsing below, or it may veto the scan entirely.
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                If Not parent.g_TOPExFunc_SubFunc.ScanSaveOne_LoadGxTime_Before(timeItem, txtscanzj, cmb_gx, FGXName, FEmpCode, loadGxTimeDone, FAction) Then
                    Return False
                End If
            End If
            ' A valid bill alone is not enough; an employee code must already be entered,
            ' otherwise the scan is discarded.
            If Not loadGxTimeDone Then
                If IsBillNo(txtscanzj, timeItem) Then
                    If String.IsNullOrWhiteSpace(FEmpCode) Then
                        PlayWavSound(PlayWavTag.撤销)
                        Toast.ShowError(parent.txtEmpCode, "请先输入职员代码.", 1500, True)
                        txtscanzj = String.Empty
                        Return False
                    End If
                Else
                    Return False
                End If
                timeItem.FBillNo = txtscanzj
                timeItem.FEmpCode = FEmpCode
                timeItem.ticGx = New Tbl.T_ICItem(0, Nothing, parent.cmb_gx.Text, MyEnv.oConn)
            End If

            ' Only Start takes the process from the combo when the scan gave none. For pause and
            ' completion the process must come from the scan or from the employee's uncompleted
            ' records below. The machine falls back to the combo for every action.
            If FAction = EGxState.Start Then
                If timeItem.FGXCode Is Nothing And parent.cmb_gx.SelectedIndex >= 0 Then
                    Dim selected_item As Item(Of String) = parent.cmb_gx.SelectedItem
                    timeItem.FGXCode = selected_item.Value
                End If
                If timeItem.FJTNumber Is Nothing And parent.cmb_jt.SelectedIndex >= 0 Then
                    Dim selected_item As Item(Of String) = parent.cmb_jt.SelectedItem
                    timeItem.FJTNumber = selected_item.Value
                End If
                Read_TextBox_FSubGroup_FEntryText3(timeItem.FSubGroup, timeItem.FSeqNo, timeItem.FEntryText3)
            Else
                If timeItem.FJTNumber Is Nothing And parent.cmb_jt.SelectedIndex >= 0 Then
                    Dim selected_item As Item(Of String) = parent.cmb_jt.SelectedItem
                    timeItem.FJTNumber = selected_item.Value
                End If
                Read_TextBox_FSubGroup_FEntryText3(timeItem.FSubGroup, timeItem.FSeqNo, Nothing)
            End If

            ' A missing process, or in subgroup/sequence mode a missing subgroup or sequence,
            ' triggers a lookup in the uncompleted records.
            If String.IsNullOrEmpty(timeItem.FGXCode) OrElse
                (Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo AndAlso
                 (String.IsNullOrEmpty(timeItem.FSubGroup) OrElse
                  String.IsNullOrEmpty(timeItem.FSeqNo))) Then

                Dim dictCond As New Dictionary
                Dim txtscan_name As String = parent.txtscan.Name

                If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                    If Not parent.g_TOPExFunc_SubFunc.ScanSaveOne_LoadUnCompleted_Before(timeItem, current_vecUncompletedID, FEmpCode, cmb_gx, QD,
                                                                                        lblGXName, ce) Then
                        Return False
                    End If
                End If

                ' The selected combo process is passed as a filter to the uncompleted-record
                ' query.
                Dim parent_gx As String = String.Empty
                If parent.cmb_gx.SelectedIndex >= 0 Then
                    Dim selected_item As Item(Of String) = parent.cmb_gx.SelectedItem
                    parent_gx = selected_item.Value
                End If
                Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(timeItem.FBillNo, timeItem.FEmpCode,
                                                                                   timeItem.FGXCode, parent_gx, timeItem.FJTNumber,
                                                                                   timeItem.FSubGroup, timeItem.FSeqNo, timeItem.FEntryText3)

            End If

            ' Still no process means the scan cannot be saved. For pause or completion in subgroup
            ' mode with a subgroup given, the error points at that tab's subgroup box, since the
            ' subgroup probably matched nothing; otherwise it points at the process combo.
            If String.IsNullOrEmpty(timeItem.FGXCode) Then
                PlayWavSound(PlayWavTag.撤销)
                If FAction <> EGxState.Start And Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo And
                    Not String.IsNullOrEmpty(timeItem.FSubGroup) Then
                    Dim txt_group As TextBox = Nothing
                    Select Case FAction
                        Case EGxState.Start
                            txt_group = parent.txt_FSubGroup1
                        Case EGxState.Pause
                            txt_group = parent.txt_FSubGroup2
                        Case EGxState.Complete
                            txt_group = parent.txt_FSubGroup3
                    End Select
                    Toast.ShowError(txt_group, String.Format("未找到可以的工序，请检查{0}设置是否正确", parent._customSet.FSubGroup_Title), 1500, True)
                Else
                    Toast.ShowError(parent.cmb_gx, "未找到可以的工序，请先为职员配置默认工序代码或直接指定", 1500, True)
                End If
                txtscanzj = String.Empty
                Return False
            End If
            ' A missing subgroup only produces an informational toast, and only when a subgroup
            ' title is configured; saving continues.
            If Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo AndAlso
                String.IsNullOrEmpty(timeItem.FSubGroup) Then
                Dim txt_group As TextBox = Nothing
                Select Case FAction
                    Case EGxState.Start
                        txt_group = parent.txt_FSubGroup1
                    Case EGxState.Pause
                        txt_group = parent.txt_FSubGroup2
                    Case EGxState.Complete
                        txt_group = parent.txt_FSubGroup3
                End Select
                If parent._customSet.FSubGroup_Title IsNot Nothing AndAlso
                    Not String.IsNullOrEmpty(parent._customSet.FSubGroup_Title) Then
                    Toast.ShowInfo(txt_group, String.Format("未设置{0}", parent._customSet.FSubGroup_Title), 3000, True)
                End If
            End If
            ' The hook can finish or stop the save itself; when it returns False, whatever it
            ' wrote into ret_success is returned.
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                If Not parent.g_TOPExFunc_SubFunc.ScanSaveOne_PrevUncompleted_SaveBefore(Me, timeItem, current_vecUncompletedID, txtscanzj, IsBatchAuto,
                                                                                      lblGXName, lbl_FQtyDD, refreshStartPause, presetValue, ret_success) Then
                    Return ret_success
                End If
            End If
            If Not timeItem.FGXCode Is Nothing Then
                ' The bill must contain an entry for the chosen process; the error goes to a toast
                ' in batch mode so batch runs are not blocked by a dialog.
                Dim ICMakeFlow As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)
                Dim entry As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(ICMakeFlow.FInterID, timeItem.FGXCode)
                If entry Is Nothing Then
                    PlayWavSound(PlayWavTag.撤销)
                    Dim msg As String = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
                    If IsBatchAuto Then
                        Toast.ShowError(msg, 5000, True)
                    Else
                        FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
                    End If

                    txtscanzj = String.Empty
                    Return False
                End If

                Dim FID_Uncompleted As Int32 = -1
                ' State check against the latest uncompleted record. It may also replace
                ' timeItem.FJTNumber with that record's machine. When it fails, nothing is saved,
                ' the scan text is still cleared below, and False is returned.
                If _CheckPrevUncompleted(txtscanzj.Trim(), timeItem, entry.Gx.FGXName, timeItem.FJTNumber, FID_Uncompleted, 0, IsBatchAuto) Then
                    lblGXName = entry.Gx.FGXName
                    lbl_FQtyDD = CStr(ICMakeFlow.FQtyDD)
                    ' The timestamp comes from the database server, so records from different
                    ' terminals share one clock.
                    Dim dt As Date = DBUtil.GetDBDateTime(MyEnv.oConn)
                    Dim currentRow As Int32 = 0
                    Dim objTmp2 As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
                    ' Machine fallback order: scan, then combo, then the employee's default
                    ' machine.
                    If timeItem.FJTNumber Is Nothing Then
                        timeItem.FJTNumber = objTmp2.FJTNumber
                    End If

                    ' For Start, a comma-separated machine list is narrowed to one machine not
                    ' already running for this employee.
                    timeItem.FJTNumber = Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, FAction)

                    ' On completion, a near-zero working time only raises a warning; the record is
                    ' still saved.
                    If FAction = EGxState.Complete Then
                        Dim IsZeroHour As Boolean = timeItem.IsZeroHour_GxHour_FHourSJ(DBUtil.GetDBDateTime(MyEnv.oConn))

                        If IsZeroHour Then
                            Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)
                        End If
                    Else
                        ' For start or pause on the process named in FGXSMOpenGXLLSGX, the
                        ' material-return view opens for the flow's linked plan order line. This
                        ' needs both plan IDs to be positive; otherwise a warning says no plan is
                        ' linked.
                        Dim GXSMOpenGXLLSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXLLSGX")
                        If Not String.IsNullOrEmpty(GXSMOpenGXLLSGX) AndAlso timeItem.FGXCode = GXSMOpenGXLLSGX AndAlso
                            Not String.IsNullOrEmpty(timeItem.FBillNo) Then
                            Dim FBillNo As String = timeItem.FBillNo
                            Dim BillTable As DataTable = MyEnv.oConn.Execute(String.Format("select FMOInterID,FMOEntryID,FInterID from icmakeflow where FBillNo='{0}'", Replace(FBillNo, "'", "''")))
                            If BillTable.Rows.Count > 0 Then
                                Dim R As DataRow = BillTable.Rows(0)
                                Dim FMOInterID As Int32 = IntD(R, 0)
                                Dim FMOEntryID As Int32 = IntD(R, 1)
                                Dim FInterID As Int32 = IntD(R, 2)
                                If FMOInterID > 0 AndAlso FMOEntryID > 0 Then
                                    ShowBackLL(MyEnv, FMOInterID, FMOEntryID)
                                Else
                                    Toast.ShowWarning("没有关联计划单", 4000, True)
                                End If
                            End If
                        End If
                    End If

                    ' Default quantity: if a previous process was completed, Start takes that
                    ' completion's FQtyLP and pause or completion keeps 0. With no previous
                    ' process, it is plan minus finished quantity, floored at 0: FQtyJH 100 and
                    ' FQtyLP 30 give 70, while 100 and 120 give 0.
                    Dim FQtyDD As Double = 0
                    Dim prevItem As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem

                    If prevItem IsNot Nothing Then
                        ' EntryText3 is copied from the previous completed process when the custom
                        ' settings link that field.
                        If parent._customSet IsNot Nothing AndAlso
                            parent._customSet.IsLinkPrevGx("FEntryText3") Then
                            timeItem.FEntryText3 = prevItem.FEntryText3
                        End If
                        If FAction = EGxState.Start Then
                            FQtyDD = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(prevItem.FIDWG)
                        End If
                    Else
                        FQtyDD = Math.Max(entry.FQtyJH - entry.FQtyLP, 0)
                    End If
                    ' The dictionary returned here describes the saved row and is reused below to
                    ' update the same grid row and to read the new FID.
                    Dim dict As Dictionary = _SaveOne(vsContent, Nothing, 0, Nothing, timeItem, objTmp2, entry.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo,
                                                      FQtyDD, dt, currentRow, presetValue)
                    ret_success = True
                    If FAction = EGxState.Complete Then
                        ' When the FGxTimeCompletedConfirm setting is on, completion is recorded
                        ' without confirming here; otherwise ConfirmCompleted creates the
                        ' completion detail.
                        If Tbl.T_GxTime.FGxTimeCompletedConfirm Then
                        Else
                            Dim MXItem_Item As Tbl.ICMakeFlowEntryMX = ConfirmCompleted(entry, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, dt, presetValue, -1)
                            ' A Nothing result from confirmation turns the overall result back to
                            ' False, even though the time record was already saved.
                            If MXItem_Item IsNot Nothing Then
                                Dim GXSMOpenGXRKSGX As String = MyEnv.oDictSysICProp.Txt("FGXSMOpenGXRKSGX")
                                If Not String.IsNullOrEmpty(GXSMOpenGXRKSGX) AndAlso timeItem.FGXCode = GXSMOpenGXRKSGX AndAlso
                                    Not String.IsNullOrEmpty(timeItem.FBillNo) Then
                                    Dim FBillNo As String = timeItem.FBillNo
                                    Dim BillTable As DataTable = MyEnv.oConn.Execute(String.Format("select FInterID from icmakeflow where FBillNo='{0}'", Replace(FBillNo, "'", "''")))
                                    If BillTable.Rows.Count > 0 Then
                                        Dim R As DataRow = BillTable.Rows(0)
                                        Dim FInterID As Int32 = IntD(R, 0)
                                        Dim objCacheValues As New Dictionary
                                        ' For the process named in FGXSMOpenGXRKSGX, a
                                        ' Balance-type bill is generated from the flow. It opens
                                        ' in the editor if "[type]" appears in
                                        ' FGenBillShowBillEditList, and otherwise in a list
                                        ' filtered to the new bill's ID.
                                        Dim FBillID_res As Int32 = GenBillDataBy99(MyEnv, FInterID, 0, "", modPubDateTime.ESourceBillDict.Balance,
                                                                                    objCacheValues, False)
                                        If FBillID_res > 0 Then
                                            Dim dtype As Int32 = ESourceBillDict.Balance
                                            If InStr(1, MyEnv.oDictSysICProp.Txt("FGenBillShowBillEditList"), "[" & dtype & "]") > 0 Then
                                                ShowBillA(parent, dtype, FBillID_res, 0, 0, Nothing, Nothing)
                                            Else
                                                ShowBillListA(parent, dtype, "v1.finterid=" & FBillID_res, Nothing, Nothing)
                                            End If
                                        End If
                                    End If
                                End If
                                PlayWavSound(PlayWavTag.红包)
                                ' The grid row is updated with the completion detail's FID and
                                ' finished quantity so it matches the database without a reload.
                                dict.Item("FIDWG") = MXItem_Item.FID
                                dict.Item("FQtyLP") = MXItem_Item.FQtyLP
                                DBGridUtil.SetGridRowData(vsContent, currentRow, dict)

                                ' All three tabs are reloaded because one scan can move a record
                                ' from one list to another.
                                If refreshStartPause Then
                                    parent.stepStart.LoadData()
                                    parent.stepPause.LoadData()
                                    parent.stepEnd.LoadData()
                                End If
                            Else
                                ret_success = False
                            End If

                        End If
                    Else
                        ' Start and pause update the MRP process progress for the flow bill's
                        ' internal ID.
                        Dim BillTable As DataTable = MyEnv.oConn.Execute(String.Format("select FInterID from icmakeflow where FBillNo='{0}'", Replace(timeItem.FBillNo, "'", "''")))
                        If BillTable.Rows.Count > 0 Then
                            Dim R As DataRow = BillTable.Rows(0)
                            Dim FInterID As Int32 = IntD(R, 0)
                            UpdateMrpGXProcess(MyEnv, FInterID)
                        End If
                        If refreshStartPause Then
                            parent.stepStart.LoadData()
                            parent.stepPause.LoadData()
                            parent.stepEnd.LoadData()
                            ' The employee's uncompleted record before the new one gets its own
                            ' tab refreshed, since its state was just superseded.
                            Dim prevLast_Uncompleted As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(dict.Int("FID"))
                            If prevLast_Uncompleted IsNot Nothing Then
                                parent.RefreshData(prevLast_Uncompleted.FAction)
                            End If
                        End If
                        If FAction = EGxState.Start Then
                            parent.ReStartTimer_OfficeWork(True)
                        End If
                        PlayWavSound(PlayWavTag.铃)
                    End If
                End If
                txtscanzj = String.Empty
            End If
            Return ret_success
        End Function

        ''' <summary>
        ''' Fills the process, machine, subgroup, sequence and EntryText3 when the scan left gaps,
        ''' using the employee's uncompleted records for this bill. If exactly one record matches,
        ''' the action is not Start and that record is in a different action, every field is copied
        ''' from it. For example, a completion scan with one record still started adopts that
        ''' record's values. Otherwise Select_FGXCode picks the process from a candidate list.
        ''' </summary>
        Private Sub Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(FBillNo As String, FEmpCode As String,
                                                                                       ByRef FGXCode As String,
                                                                                       ByRef parentGXCode As String, ByRef FJTNumber As String,
                                                                                       ByRef FSubGroup As String, ByRef FSeqNo As String,
                                                                                       ByRef FEntryText3 As String)
            Dim dtUncompleted As DataTable = Tbl.T_GxTime.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(
                                                                                                    FJTNumber,
                                                                                                    FBillNo, FEmpCode,
                                                                                                    FSubGroup,
                                                                                                    FSeqNo,
                                                                                                    parentGXCode)
            ' Both operands of And are always evaluated; the shortcut applies only to that single
            ' differing-action case.
            If dtUncompleted.Rows.Count = 1 And FAction <> EGxState.Start Then
                Dim R As DataRow = dtUncompleted.Rows(0)
                Dim oldAction As Int32 = IntD(R, "FAction")
                If oldAction <> FAction Then
                    FGXCode = TxtD(R, "FGXCode")
                    FJTNumber = TxtD(R, "FJTNumber")
                    FSubGroup = TxtD(R, "FSubGroup")
                    FSeqNo = TxtD(R, "FSeqNo")
                    FEntryText3 = TxtD(R, "FEntryText3")
                    Exit Sub
                End If
            End If

            Dim current_vecUncompletedID As New Vector
            Dim dict As Dictionary
            Dim uncompletedGxCodeList As New List(Of String)
            Dim curGxCode As String
            ' Candidates are the distinct process codes of the uncompleted records, in table
            ' order.
            For Each R As DataRow In dtUncompleted.Rows
                curGxCode = TxtD(R, "FGXCode")
                If Not uncompletedGxCodeList.Contains(curGxCode) Then
                    uncompletedGxCodeList.Add(curGxCode)
                End If
                dict = New Dictionary
                dict.Add("FID", IntD(R, "FID"))
                dict.Add("FGXCode", TxtD(R, "FGXCode"))
                dict.Add("FJTNumber", TxtD(R, "FJTNumber"))
                dict.Add("FSubGroup", TxtD(R, "FSubGroup"))
                dict.Add("FSeqNo", TxtD(R, "FSeqNo"))
                current_vecUncompletedID.Add(dict)
            Next
            dtUncompleted.Dispose()

            Dim IsUsePriorProduceGX As Boolean
            Dim objTmp As New Tbl.T_Emp(0, FEmpCode, False)
            If objTmp.LoadOne() Then
                ' Only for Start, the employee's comma-separated default process codes are
                ' appended to the candidates, skipping duplicates.
                If FAction = EGxState.Start Then
                    Dim s_FGXCode As String = objTmp.FGXCode
                    If Not String.IsNullOrEmpty(s_FGXCode) Then
                        Dim s_FGXCode_Values As String() = s_FGXCode.Split(New Char() {","c})
                        For Each itemObj As String In s_FGXCode_Values
                            curGxCode = itemObj
                            If Not uncompletedGxCodeList.Contains(curGxCode) Then
                                uncompletedGxCodeList.Add(curGxCode)
                            End If
                        Next
                        IsUsePriorProduceGX = True
                    End If
                End If
                ' When no machine is known yet, the employee's default machine is used, for every
                ' action.
                If FJTNumber Is Nothing Then
                    FJTNumber = objTmp.FJTNumber
                End If
            End If


            Dim uncompletedGxNameList As New List(Of String)
            FGXCode = Select_FGXCode(uncompletedGxCodeList, uncompletedGxNameList, FGXCode)
        End Sub

        ''' <summary>
        ''' Applies only to Start with a non-empty value; other actions get the input back
        ''' unchanged, even a comma list. The first listed machine that the employee is not already
        ''' running uncompleted is returned: "J1,J2,J3" with J1 running gives J2. If all are
        ''' running, the first one is returned.
        ''' </summary>
        Friend Function Check_Emp_Next_FJTNumber(FEmpCode As String, FJTNumber As String, FAction As Int32) As String
            If String.IsNullOrEmpty(FJTNumber) Or Not FAction = EGxState.Start Then
                Return FJTNumber
            Else
                Dim s_vec As String() = FJTNumber.Split(New Char() {","c})
                Dim list_AlreadyStart_UnCompleted As List(Of String) = Tbl.T_GxTime.GetList_FJTNumber_Emp_AlreadyStart_UnCompleted(FEmpCode)
                For index As Integer = 0 To s_vec.Length - 1
                    FJTNumber = s_vec.ElementAt(index)
                    If list_AlreadyStart_UnCompleted.Contains(FJTNumber) Then
                    Else
                        Return FJTNumber
                    End If
                Next
                Return s_vec(0)
            End If
        End Function

        ''' <summary>
        ''' Finds the latest uncompleted record and decides whether this step's action may follow
        ''' it. Start is allowed with no record or after a pause; pause and completion are allowed
        ''' only after a start. Any other case shows a message, by toast in batch mode or otherwise
        ''' by dialog, and returns False. FID is set only when a record is found, and the found
        ''' record's machine overwrites FJTNumber.
        ''' </summary>
        Friend Function _CheckPrevUncompleted(where As String, timeItem As Tbl.T_GxTime, FGXName As String,
                                              ByRef FJTNumber As String, ByRef FID As Int32, FIDCur As Int32,
                                              IsBatchAuto As Boolean) As Boolean
            Dim ret_HasUnCompleted As Boolean
            Dim FAction_HasUncompleted As Int32 = -1

            Dim prevLast_Uncompleted As Tbl.T_GxTime = Nothing
            Dim LoadPrevLast_UncompletedDone As Boolean = False
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                ' where is only passed to the hook; the default lookup ignores it.
                prevLast_Uncompleted = parent.g_TOPExFunc_SubFunc.CheckPrevUncompleted_LoadLastOne(where, timeItem, FIDCur, LoadPrevLast_UncompletedDone)
            End If

            ' The hook can mark the lookup done, so a Nothing result then means no uncompleted
            ' record instead of falling back.
            If Not LoadPrevLast_UncompletedDone AndAlso prevLast_Uncompleted Is Nothing Then
                ' With a current FID, the record before it is used, so a row does not conflict
                ' with itself; otherwise the employee's last uncompleted record is used.
                If FIDCur > 0 Then
                    prevLast_Uncompleted = timeItem.GetPrevLast_Uncompleted(FIDCur)
                Else
                    prevLast_Uncompleted = timeItem.GetLast_Uncompleted()
                End If
            End If

            If Not prevLast_Uncompleted Is Nothing Then
                ret_HasUnCompleted = True
                FID = prevLast_Uncompleted.FID
                FAction_HasUncompleted = prevLast_Uncompleted.FAction

                Dim FJTNumber_prev As String = prevLast_Uncompleted.FJTNumber
                ' The comparison ignores case; a Nothing FJTNumber never equals the previous
                ' machine, so it is always replaced.
                If Not FJTNumber_prev Is Nothing Then
                    If Not FJTNumber_prev.Equals(FJTNumber, StringComparison.CurrentCultureIgnoreCase) Then
                        FJTNumber = FJTNumber_prev
                    End If
                End If
            End If

            Dim msg As String = Nothing
            ' Message context: the machine, plus the subgroup and sequence when subgroup/sequence
            ' mode is on.
            Dim strInfo As String = "机台" & FJTNumber
            If Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo Then
                If Not String.IsNullOrEmpty(timeItem.FSubGroup) Then
                    strInfo &= " " & parent._customSet.FSubGroup_Title & timeItem.FSubGroup
                End If
                If Not String.IsNullOrEmpty(timeItem.FSeqNo) Then
                    strInfo &= " 序号" & timeItem.FSeqNo
                End If
            End If
            Select Case FAction
                Case EGxState.Start
                    If Not ret_HasUnCompleted Or FAction_HasUncompleted = EGxState.Pause Then
                        Return True
                    ElseIf FAction_HasUncompleted = EGxState.Start Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经启动.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf FAction_HasUncompleted = EGxState.Complete Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工，需要检查数据.", timeItem.FBillNo, FGXName, strInfo)
                    End If
                Case EGxState.Pause
                    If FAction_HasUncompleted = EGxState.Start Then
                        Return True
                    ElseIf FAction_HasUncompleted = EGxState.Pause Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经暂停.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf Not ret_HasUnCompleted Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 未启动或已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf FAction_HasUncompleted = EGxState.Complete Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工，需要检查数据.", timeItem.FBillNo, FGXName, strInfo)
                    End If
                Case EGxState.Complete
                    If FAction_HasUncompleted = EGxState.Start Then
                        Return True
                    ElseIf FAction_HasUncompleted = EGxState.Pause Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 是暂停状态，不能完工.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf FAction_HasUncompleted = EGxState.Complete Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf Not ret_HasUnCompleted Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 未启动或已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    End If

            End Select
            ' A denied transition with no matching message still returns False, but silently.
            If Not msg Is Nothing Then
                PlayWavSound(PlayWavTag.撤销)
                ' Outside subgroup/sequence mode, the message adds a note that the machine does
                ' not take part in the state check.
                If Not Tbl.T_GxTime.IsMulti_By_FSubGroup_FSeqNo Then
                    msg &= vbCrLf + vbCrLf + "注：机台不参与状态判断"
                End If
                If IsBatchAuto Then
                    Toast.ShowError(msg, 5000, True)
                Else
                    FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Allows a change only when the given row is this employee's last row for the same
        ''' process, machine, bill, subgroup and sequence. Otherwise it plays the undo sound, shows
        ''' a toast in batch mode or a dialog otherwise, and returns False.
        ''' </summary>
        Friend Function _CheckUnallowUpdate(FGXCode As String, FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String,
                                            FSeqNo As String, FGXName As String, currentFID As Int32, IsBatchAuto As Boolean) As Boolean

            Dim IsLastRow As Boolean = Tbl.T_GxTime.IsLastRow(FGXCode, FJTNumber, FBillNo, FEmpCode, FSubGroup, FSeqNo, currentFID)
            If IsLastRow Then
                Return True
            Else
                PlayWavSound(PlayWavTag.撤销)
                ' Placeholders are used out of order: {0} bill, {2}{3} subgroup title and value,
                ' {4} sequence, then {1} process name.
                Dim msg As String = String.Format("工序流程{0} {2}{3} 序号{4} 工序{1} 不是当前职员最后一条.", FBillNo, FGXName, parent._customSet.FSubGroup_Title, FSubGroup, FSeqNo)
                If IsBatchAuto Then
                    Toast.ShowError(msg, 5000, True)
                Else
                    FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
                End If
                Return False
            End If
        End Function
    End Class
End Class
