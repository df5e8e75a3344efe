' Records the completion of a production-flow step and keeps the time log table t_gxtime linked to
' the ICMakeFlowEntryMX detail rows through FIDWG. ConfirmCompleted builds a detail dictionary
' from a T_GxTime item, inserts the row, then writes FIDWG and FQtyLP back onto the matching
' t_gxtime rows. The repair routines replay ConfirmCompleted for rows with FAction 3 that have no
' link, copy links onto earlier rows of the same group, and recompute hour totals. _SaveOne
' inserts one t_gxtime row and appends it to the grid, and SetUpdatePanel_StartPause loads a grid
' row into edit controls. When parent.g_TOPExFunc_SubFunc is set, its hooks can replace the
' default lookups and where clauses.
Imports System.Drawing.Drawing2D
Imports BFO.InputUtil
Imports BFO.DBUtil
Imports BFO.BFOLocalConfig
Imports BFO.DateUtil
Imports BFO.Filter
Imports BFO.DBGridUtil
Imports BFO
Imports BFO.Const2
Imports PrileRia.Tbl
Imports JYPublicBase.Fmt

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    Partial Friend Class EntryStep
        ''' <summary>
        ''' Inserts one ICMakeFlowEntryMX row for the step held in timeItem and links t_gxtime rows
        ''' to it, returning the inserted row. A positive FID_repair narrows the link to that single
        ''' t_gxtime row, which is how OneUpdate_RepairFIDWG replays a completion after the fact.
        ''' </summary>
        Friend Function ConfirmCompleted(ByVal flowEntry As ICMakeFlowEntry, ByVal timeItem As T_GxTime, ByVal FJTNumber As String, ByVal FEntryText3 As String, ByVal now As DateTime, ByVal presetValue As FrmBatchInput.PresetValue, Optional FID_repair As Integer = -1) As ICMakeFlowEntryMX
            Dim tcurGx = timeItem.GetCurrentStartItem()
            Dim qty As Double
            ' Falls back to the flow entry's remaining plan when there is no current start item or
            ' its FQtyJH is 0, clamped at zero: FQtyJH 100 with FQtyLP 30 gives 70, and with
            ' FQtyLP 120 gives 0 rather than -20.
            If tcurGx Is Nothing OrElse tcurGx.FQtyJH = 0 Then
                qty = Math.Max(flowEntry.FQtyJH - flowEntry.FQtyLP, 0)
            Else
                qty = tcurGx.FQtyJH
            End If
            ' CountGxHour supplies the FHourSJ and FHourYC totals that are copied into the detail
            ' row.
            Dim ghour = timeItem.CountGxHour()
            Dim dict as new Dictionary()
            dict("FItemIDNumber") = timeItem.FGXCode
            dict("FItemIDName") = flowEntry.Gx.FGXName
            dict("FHourSJ") = ghour.FHourSJ
            dict("FHourYC") = ghour.FHourYC
            dict("FEntryText1") = FJTNumber
            ' Without preset values, FEntryDate1 and FNote are left out of dict entirely.
            If presetValue IsNot Nothing Then
                dict("FEntryDate1") = presetValue.FEntryDate1
                dict("FNote") = presetValue.FNote
            End If
            ' Looks up the employee by code only to store the name in FEntryText2.
            Dim temp_T_Emp As T_Emp = New T_Emp(0, timeItem.FEmpCode, True)
            dict("FEntryText2") = temp_T_Emp.FEmpName

            dict("FQtyLP") = qty
            ' When the system property FGXPriceFromItem is 1, the price comes from the t_icitem
            ' row whose fnumber equals the step code, with quotes doubled. The amount is quantity
            ' times price, e.g. 70 × 2.5 = 175.
            If Val(MyEnv.oDictSysICProp("FGXPriceFromItem")) = 1 Then
                dict("FPlanPrice") = Val(GetFieldValue(MyEnv.oConn, "select FPlanPrice from t_icitem where fnumber='" + Replace(dict.Txt("FItemIDNumber"), "'", "''") + "'"))
                dict("FPlanAmount") = Val(dict("FQtyLP")) * Val(dict("FPlanPrice"))
            End If
            dict("FSubGroup") = timeItem.FSubGroup
            dict("FSeqNo") = timeItem.FSeqNo
            ' FEntryText3 is copied only when the custom settings mark it as saved to the detail
            ' table.
            If parent._customSet.IsSaveToMX("FEntryText3") Then
                dict("FEntryText3") = FEntryText3
            End If
            ' The where clause is chosen in this priority: the extension hook first, then the
            ' default clause built from job, bill, employee, step, subgroup and sequence. A
            ' positive FID_repair overrides both. The same strWhere drives the start-time lookup
            ' and the final update, so both touch the same rows.
            Dim strWhere As String = Nothing
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                strWhere = parent.g_TOPExFunc_SubFunc.ConfirmCompleted_GetWhere(timeItem)
            End If
            If strWhere Is Nothing Then
                strWhere = T_GxTime.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(timeItem.FJTNumber, timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo, , )
            End If
            If FID_repair > 0 Then
                strWhere = String.Format("FID={0}", FID_repair)
            End If
            ' The earliest start action (FAction = EGxState.Start) among the matched rows gives
            ' the start date. If there is none, the completion time now is used.
            Dim FDateJS = GetFieldValue(GetDBConn(), String.Format("select top 1 FActionTime from t_gxtime where {0} and FAction = {1} order by FActionTime asc", strWhere, Val(EGxState.Start)))
            If FDateJS Is Nothing Then
                FDateJS = now
            End If
            ' The start fields FDateJS and FDateST get the first start time, while FDateED and
            ' FDateSC get the completion time.
            dict("FDateJS") = FDateJS
            dict("FDateST") = FDateJS
            dict("FDateED") = now
            dict("FDateSC") = now
            ' Values carried in timeItem.ToMX override the quantity and defect fields. FDateJS is
            ' replaced only when FJSR is non-empty.
            If timeItem.ToMX IsNot Nothing Then
                dict("FQtyLP") = timeItem.ToMX.FQtyLP
                dict("FQtyBLP") = timeItem.ToMX.FQtyBLP
                dict("FBLYY") = timeItem.ToMX.FBLYY
                dict("FJSR") = timeItem.ToMX.FJSR
                dict("FQtyBLPTZ") = timeItem.ToMX.FQtyBLPTZ
                If Not String.IsNullOrEmpty(timeItem.ToMX.FJSR) Then
                    dict("FDateJS") = timeItem.ToMX.FDateJS
                End If
            End If
            Dim item As ICMakeFlowEntryMX = ICMakeFlowEntryMX.InsertOne_To(flowEntry, dict, timeItem.FGXCode, now)
            ' Resets the returned item to the quantity computed at the top, so t_gxtime receives
            ' that value even when a ToMX quantity was inserted into the detail row.
            item.FQtyLP = qty
            Dim dictUpd as new Dictionary()
            dictUpd("FIDWG") = item.FID
            dictUpd("FQtyLP") = item.FQtyLP
            ' Every t_gxtime row matched by strWhere gets the new detail FID in FIDWG together
            ' with the quantity.
            Dim sqlUpd As String = new DBUtil.UpdateBuilder("t_gxtime", dictUpd).SetAllWhere.AndM(strWhere).ToSql
            Dim recUpd As Integer = GetDBConn().ExecuteNonQuery(sqlUpd)
            Return item
        End Function
        Friend Sub OneUpdate_RepairFIDWG()
            ' Collects rows with FAction 3 that still have FIDWG 0, oldest first. When there are
            ' none, it runs the start/pause propagation and reports that nothing needed repair.
            Dim rs = GetRecordSet(GetDBConn(), "select FID,FBillNo,FGXCode,FEmpCode,FJTNumber,FSubGroup,FSeqNo,FEntryText3,FActionTime from t_gxtime t where t.FAction =3 and t.FIDWG=0 and FActionTime>= '2020-12-31' order by t.FActionTime")
            If rs.RecordCount = 0 Then
                DisposeRecordset(rs)
                OneUpdate_RepairFIDWG_StartPause()
                MessageBox.Show("排查扫描完工数据的完工记录都正常", "排查", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The second button, Cancel, is the default, so pressing Enter does not start the
            ' repair.
            If MessageBox.Show(String.Format("检查到扫描完工数据有 {0} 条完工记录不正常，是否修复？", rs.RecordCount), "排查", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
                DisposeRecordset(rs)
                Return
            End If
            ' dtNow is the fallback when a row's FActionTime is null.
            Dim dtNow = Now
            Dim cntRepair as Integer = 0
            Dim preset As FrmBatchInput.PresetValue = Nothing
            Dim whereSearch as String
            Dim listFIDGX as New List(Of Integer)
            Dim recStartPause as ADODB.Recordset
            Dim cnt As Integer = 0
            Do
                Dim FID As Integer = rs.Int("FID")
                Dim FBillNo As String = rs.Txt("FBillNo")

                Dim FGXCode As String = rs.Txt("FGXCode")
                Dim FJTNumber As String = rs.Txt("FJTNumber")
                Dim FEmpCode As String = rs.Txt("FEmpCode")
                Dim FSubGroup As String = rs.Txt("FSubGroup")
                Dim FSeqNo As String = rs.Txt("FSeqNo")
                Dim FEntryText3 As String = rs.Txt("FEntryText3")
                ' The row's own action time is passed as now to ConfirmCompleted, so the replayed
                ' detail row carries the original completion time rather than the repair time.
                Dim FActionTime As DateTime = rs.GetValue(Of DateTime)(-1, "FActionTime", dtNow)
                Dim ICMakeFlow As New ICMakeFlow(FBillNo, MyEnv.oConn)
                Dim flowEntry As ICMakeFlowEntry = ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(ICMakeFlow.FInterID, FGXCode)
                ' Rows whose order has no flow entry for the step are skipped and not counted in
                ' cntRepair.
                If flowEntry Is Nothing Then
                    '生产订单有缺失，理论上是不可能出现的，以后请不要拿生产订单撤单
                    '可以有类似工序，如果工序不一致，那这个工序的完工报工就缺失，需要重新下达工单。
                    '找不到生产流程明细
                    rs.MoveNext()
                    Continue Do
                End If

                Dim timeItem As T_GxTime = New T_GxTime(FJTNumber, FBillNo, FEmpCode, FGXCode, FSubGroup, FSeqNo)
                ' Passing FID confines ConfirmCompleted's FIDWG update to this single row.
                Dim res = ConfirmCompleted(flowEntry, timeItem, FJTNumber, FEntryText3, FActionTime, preset, FID)
                cntRepair += 1
                whereSearch = T_GxTime.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(FJTNumber, FBillNo, FEmpCode, FGXCode, , , , FID)
                ' Rows of the same job, bill, employee and step whose action time is at or before
                ' this completion are gathered. All of them are pointed at the new detail FID in
                ' one IN update, and cnt adds up the affected rows.
                recStartPause = BFO.DBUtil.GetRecordSet(GetDBConn(), String.Format("select FID from t_gxtime where {0} and FActionTime <='{1}'", whereSearch, ToDateStr(FActionTime)))
                If recStartPause.RecordCount > 0 Then
                    ' Clearing the list on each pass keeps IDs from a previous completion out of
                    ' this update.
                    listFIDGX.Clear()
                    Do
                        listFIDGX.Add(recStartPause.Int("FID"))
                        recStartPause.MoveNext()
                    Loop Until recStartPause.EOF
                    cnt += GetDBConn().ExecuteNonQuery(String.Format("update t_gxtime set FIDWG={1} where FID in ({0})", StrJoin(listFIDGX), res.FID))
                End If
                BFO.DBUtil.DisposeRecordset(recStartPause)
                rs.MoveNext()
            Loop Until rs.EOF
            DisposeRecordset(rs)
            MessageBox.Show(String.Format("共修复扫描完工数据的完工记录 {0} 条，开始和暂停 {1} 条", cntRepair, cnt), "排查修复", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
        Friend Sub OneUpdate_RepairFIDWG_StartPause()
            ' Unlike the repair above, this routine does not prompt. For each already linked row
            ' with FAction 3, it copies that row's FIDWG onto earlier rows of the same job, bill,
            ' employee and step.
            Dim rs = GetRecordSet(GetDBConn(), "select FID,FBillNo,FGXCode,FEmpCode,FJTNumber,FSubGroup,FSeqNo,FActionTime,FIDWG from t_gxtime t where t.FAction =3 and t.FIDWG>0 and FActionTime>= '2020-12-31' order by t.FActionTime")
            Dim recStartPause As ADODB.Recordset
            Dim cnt As Integer = 0
            Dim listFIDGX As New List(Of Integer)
            Dim FID, FIDWG As Integer
            Dim FBillNo, FGXCode, FEmpCode, FJTNumber As String
            Dim FActionTime As DateTime
            Dim whereSearch As String
            ' The check guards the Do...Loop Until, which reads a field before testing EOF and
            ' would fail on an empty recordset.
            If rs.RecordCount > 0 Then
                Do
                    FID = rs.Int("FID")
                    FBillNo = rs.Txt("FBillNo")
                    FGXCode = rs.Txt("FGXCode")
                    FEmpCode = rs.Txt("FEmpCode")
                    FJTNumber = rs.Txt("FJTNumber")
                    FIDWG = rs.Int("FIDWG")
                    FActionTime = rs.GetValue(Of DateTime)(-1, "FActionTime", Now)
                    whereSearch = T_GxTime.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(FJTNumber, FBillNo, FEmpCode, FGXCode, , , , FID)
                    recStartPause = BFO.DBUtil.GetRecordSet(GetDBConn(), String.Format("select FID from t_gxtime where {0} and FActionTime <='{1}'", whereSearch, ToDateStr(FActionTime)))
                    If recStartPause.RecordCount > 0 Then
                        listFIDGX.Clear()
                        Do
                            listFIDGX.Add(recStartPause.Int("FID"))
                            recStartPause.MoveNext()
                        Loop Until recStartPause.EOF
                        ' Earlier rows take the completion row's existing FIDWG, not a newly
                        ' inserted detail ID.
                        cnt += GetDBConn().ExecuteNonQuery(String.Format("update t_gxtime set FIDWG={1} where FID in ({0})", StrJoin(listFIDGX), FIDWG))
                    End If
                    BFO.DBUtil.DisposeRecordset(recStartPause)
                    rs.MoveNext()
                Loop Until rs.EOF
            End If
            DisposeRecordset(rs)
            MessageBox.Show(String.Format("共修复扫描完工数据的完工记录的开始和暂停数据 {0} 条", cnt), "排查修复", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
        Friend Sub OneUpdate_ReCalMxHour()
            ' Selects the detail rows linked from rows with FAction 3 whose action time falls
            ' between the parent's FDate1 and FDate2, widened to whole days.
            Dim getSQL = String.Format("
                select FID, mx.FHourSJ,mx.FHourYC from ICMakeFlowEntryMX mx
                 where FID in (
                        select DISTINCT FIDWG from t_gxtime t 
                         where t.FAction={0} and t.FIDWG>0 and (FActionTime>= '{1}' and FActionTime<='{2}'))
                 order by FID", 3, GetOneDayStart(parent.FDate1.Value), GetOneDayEnd(parent.FDate2.Value))
            Dim listMX As New List(Of ICMakeFlowEntryMX)
            ' All rows are read into listMX and the reader is disposed before any update is
            ' issued.
            Using rd As Data.Common.DbDataReader = GetDataReader(GetDBConn(), getSQL)
                Dim MX As ICMakeFlowEntryMX
                Do While rd.Read()
                    MX = New ICMakeFlowEntryMX
                    MX.FID = IntD(rd, 0)
                    MX.FHourSJ = DecD(rd, 1)
                    MX.FHourYC = DecD(rd, 2)
                    listMX.Add(MX)
                Loop
            End Using
            Dim cnt As Integer = 0
            ' One T_GxTime instance is reused for every row. Only FIDWG changes, and CountGxHour
            ' receives the matching FIDWG filter explicitly.
            Dim timeItem As New T_GxTime(-1)
            For Each MX In listMX
                timeItem.FIDWG = MX.FID
                Dim ghour = timeItem.CountGxHour(Nothing, String.Format("FIDWG={0}", timeItem.FIDWG))
                ' The update runs only when either stored total differs from the recomputed one.
                ' Stored 8 and 0.5 against computed 8 and 0.5 writes nothing and is not counted.
                If Not Object.Equals(MX.FHourSJ, ghour.FHourSJ) OrElse Not Object.Equals(MX.FHourYC, ghour.FHourYC) Then
                    cnt += GetDBConn().ExecuteNonQuery(String.Format("update ICMakeFlowEntryMX set FHourSJ={1},FHourYC={2} where FID = {0}", timeItem.FIDWG, ghour.FHourSJ, ghour.FHourYC))
                End If
            Next
            MessageBox.Show(String.Format("共修复扫描完工数据的工时统计 {0} 条", cnt), "排查修复", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
        '撤单
        Public Function CancelComplete(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal FID As Integer, ByVal FIDWG As Integer) As Integer
            ' Deletes the detail row for FIDWG and clears the link on every t_gxtime row that
            ' points to it. The result is the sum of both affected counts, and it is 0 without any
            ' change when FIDWG is not positive.
            Dim cnt As Integer = 0
            If FIDWG > 0 Then
                cnt += ICMakeFlowEntryMX.DeleteOne(FIDWG)
                cnt += GetDBConn().ExecuteNonQuery(String.Format("update t_gxtime set FIDWG = '' where FIDWG ={0}", FIDWG))
            End If
            Return cnt
        End Function

        ''' <summary>
        ''' Inserts one t_gxtime row for timeItem marked as the latest (FIsLast 1) and unlinked
        ''' (FIDWG 0), then clears FIsLast on the group's other rows. It appends the row to
        ''' vsContent and returns its dictionary including the new FID. It returns Nothing when the
        ''' post-insert hook rejects the save.
        ''' </summary>
        Friend Function _SaveOne(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal dict As Dictionary, ByVal fqtyLP As Integer, ByVal fbillnoold As String, ByVal timeItem As T_GxTime, ByVal emp As T_Emp, ByVal FGXName As String, ByVal FEntryText3 As String, ByVal fbillno As String, ByVal FQtyJH As Double, ByVal now As DateTime, ByRef lastRow As Integer, ByVal presetValue As FrmBatchInput.PresetValue) As Dictionary
            Dim dictDB As Dictionary = Nothing
            Dim nCanInsert as Integer = 0
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                ' The hook may supply the starting dictionary. nCanInsert is handed to both later
                ' hooks as well.
                dictDB = parent.g_TOPExFunc_SubFunc.SaveOne_LoadBefore(timeItem, dict, nCanInsert)
            End If
            If dictDB Is Nothing Then
                dictDB = New Dictionary
                ' Item name, model and ID are looked up through the order number fbillnoold, while
                ' the stored FBillNo is fbillno.
                Dim strSQL As String = String.Format("select u1.FName,u1.FModel,u1.FItemID from ICMakeFlow as v1 " + _
                                                     " inner join t_icitem  u1 on v1.fitemid=u1.FItemID and v1.FBillNo='" + Replace(fbillnoold, "'", "''") + "'")
                Dim rs As ADODB.Recordset = GetDBConn().Execute(strSQL)
                dictDB("FBillNo") = fbillno
                Dim sqlstr As String = String.Format("select FItemID from ICMakeFlow where FBillNo='" + Replace(fbillnoold, "'", "''") + "'")
                ' When no order matches, FName, FModel and FItemID stay absent from the inserted
                ' row.
                If CType(rs, DataTable).Rows.Count > 0 Then
                    dictDB("FName") = rs.Txt("FName")

                    dictDB("FModel") = rs.Txt("FModel")
                    dictDB("FItemID") = rs.Int("FItemID")
                End If
                rs.Dispose()
            End If
            '设置基础的字段值
            dictDB("fqtyLP") = fqtyLP
            ' JZFQTY starts equal to the reported quantity.
            dictDB("JZFQTY") = fqtyLP
            dictDB("FEntryText3") = timeItem.FEntryText3
            dictDB("FAction") = FAction
            dictDB("FActionTime") = now
            dictDB("fbillnoold") = fbillnoold
            dictDB("FEmpCode") = timeItem.FEmpCode
            dictDB("FGXCode") = timeItem.FGXCode
            dictDB("FJTNumber") = timeItem.FJTNumber
            dictDB("FIDWG") = 0
            dictDB("FIsLast") = 1
            dictDB("FSubGroup") = timeItem.FSubGroup
            dictDB("FSeqNo") = timeItem.FSeqNo
            ' FSeqNoI and FSeqNoX are written only when timeItem carries them.
            If timeItem.FSeqNoI > 0 Then
                dictDB("FSeqNoI") = timeItem.FSeqNoI
            End If
            If Not String.IsNullOrEmpty(timeItem.FSeqNoX) Then
                dictDB("FSeqNoX") = timeItem.FSeqNoX
            End If
            If parent._customSet.IsLinkPrevGx("FEntryText3") Then
                dictDB("FEntryText3") = timeItem.FEntryText3
            End If
            dictDB("FQtyJH") = FQtyJH
            ' A batch preset supplies FEntryDate1, and its note goes into FPauseyy. Otherwise the
            ' pause text comes from timeItem.
            If presetValue IsNot Nothing Then
                dictDB("FEntryDate1") = presetValue.FEntryDate1
                dictDB("FPauseyy") = presetValue.FNote
            Else
                dictDB("FPauseyy") = timeItem.FPauseYY
            End If
            Dim sql As String = New DBUtil.InsertBuilder("t_gxtime", dictDB).AllToSQL
            ' The local AutoIncrement on FID yields the new key through LastInsertInt. The key
            ' must be stored in dictDB before the hooks and the grid use it.
            Dim autoInc As New DBUtil.AutoIncrement("t_gxtime", Nothing, DBUtil.EIncrementType.Local) With {.FMKey = "FID"}
            Dim affected As Integer = ExecuteInsert(GetDBConn(), sql, autoInc)
            Dim newFID As Integer = autoInc.LastInsertInt
            dictDB("FID") = newFID

            ' The hook runs only for the main content grid. When it returns False, FIsLast is not
            ' cleared and no grid row is added, but the insert has already happened.
            If oSpread.Name = parent.vsContent.Name Then
                If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                    Dim ret = parent.g_TOPExFunc_SubFunc.SaveOne_SaveAfter_UpdateBefore(dict, nCanInsert, timeItem, dictDB, newFID, autoInc, affected, 0)
                    If Not ret Then
                        Return Nothing
                    End If
                End If
            End If

            Dim dictNotLast As New Dictionary
            dictNotLast("FIsLast") = 0
            Dim whereClause As String = Nothing
            If parent.g_TOPExFunc_SubFunc IsNot Nothing Then
                whereClause = parent.g_TOPExFunc_SubFunc.SaveOne_LoadUpdateWhere(dict, timeItem, newFID)
            End If
            If whereClause Is Nothing Then
                whereClause = T_GxTime.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(timeItem.FJTNumber, timeItem.FBillNo, timeItem.FEmpCode, timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo, , newFID)
            End If
            ' Limits the update to rows still flagged, so rows already at 0 are not counted again
            ' in affected.
            whereClause = whereClause & " and FIsLast<> 0"  '更新之前的数据都是非最后一次
            ' Marks the matched rows of the group as no longer last. The new row was inserted with
            ' FIsLast 1.
            sql = New DBUtil.UpdateBuilder("t_gxtime", dictNotLast).SetAllWhere.AndM(whereClause).ToSQL
            affected += GetDBConn().ExecuteNonQuery(sql)

            ' Grows vsContent, not oSpread, by one row and fills it from dictDB plus the display
            ' names. The row number is returned through lastRow.
            Dim fRows As Integer = vsContent.MaxRows + 1
            vsContent.MaxRows = fRows
            vsContent.InsertRows(fRows, 1)
            dictDB("FEmpName") = emp.FEmpName
            dictDB("FGXName") = FGXName

            SetGridRowData(vsContent, fRows, dictDB)

            lastRow = fRows
            Return dictDB
        End Function

        Public Function SetUpdatePanel_StartPause(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal eRow As Integer, _
                                                  ByVal txt_ZTYY As TextBox, ByVal txt_FQtyLP3 As TextBox, _
                                                  ByVal txt_FGXCode As TextBox, ByVal lbl_FGXName As Label, _
                                                  ByVal txt_FJTNumber As TextBox, ByVal txt_FMinuteYC As TextBox, ByVal txt_FNote As TextBox, _
                                                  ByVal txt_FSubGroup As TextBox, ByVal txt_FSeqNo As TextBox, _
                                                  ByVal txt_FEntryText3 As TextBox, ByVal lbl_FQtyDD As Label, _
                                                  ByVal txt_FQtyJH As TextBox, ByVal txt_FJJR As TextBox, _
                                                  ByVal dtp_FEntryDate1 As DateTimePicker, txt_FEntryNum1 As TextBox, _
                                                  txt_FEntryText4 As TextBox) As Dictionary
            ' Copies grid row eRow into the edit controls and returns the row dictionary. Optional
            ' controls passed as Nothing are skipped.
            Dim dict As Dictionary = GetGridRowData(vsContent, eRow)
            txt_FGXCode.Text = dict.Txt("FGXCode")
            lbl_FGXName.Text = dict.Txt("FGXName")
            txt_FJTNumber.Text = dict.Txt("FJTNumber")

            If txt_FQtyLP3 IsNot Nothing Then txt_FQtyLP3.Text = dict.Dbl("FQtyLP")
            ' Val turns a missing FMinute into 0.
            txt_FMinuteYC.Text = Val(dict("FMinute"))
            txt_FNote.Text = dict.Txt("FPauseyy")

            txt_FSubGroup.Text = dict.Txt("FSubGroup")
            txt_FSeqNo.Text = dict.Txt("FSeqNo")
            txt_FEntryText3.Text = dict.Txt("FEntryText3")
            Dim fbillno As String = dict.Txt("FBillNo")
            ' The order quantity FQtyDD is read from ICMakeFlow for the row's bill. The
            ' planned-quantity box shows FQtyDD rather than the row's FQtyJH.
            Dim icmakeFlow As New ICMakeFlow(fbillno, MyEnv.oConn)
            lbl_FQtyDD.Text = icmakeFlow.FQtyDD

            If txt_FQtyJH IsNot Nothing Then
                txt_FQtyJH.Text = txt_FQtyJH.Text
                txt_FQtyJH.Text = icmakeFlow.FQtyDD
            End If
            If txt_FJJR IsNot Nothing Then
                txt_FJJR.Text = dict.Txt("FJJR")
            End If
            If dtp_FEntryDate1 IsNot Nothing Then
                Dim str As String = dict.Txt("FEntryDate1")
                ' The picker changes only when the row has non-empty FEntryDate1 text, which is
                ' converted to a date on assignment.
                If Not String.IsNullOrEmpty(str) Then
                    dtp_FEntryDate1.Value = str
                End If
            End If
            If txt_FEntryNum1 IsNot Nothing Then
                txt_FEntryNum1.Text = Val(dict("FEntryNum1"))
            End If
            If txt_FEntryText4 IsNot Nothing Then
                txt_FEntryText4.Text = dict.Txt("FEntryText4")
            End If

            ' txt_ZTYY shows FPauseyy1, while txt_FNote above shows FPauseyy.
            If txt_ZTYY IsNot Nothing Then
                txt_ZTYY.Text = dict.Txt("FPauseyy1")
            End If
            Return dict
        End Function
    End Class
End Class
