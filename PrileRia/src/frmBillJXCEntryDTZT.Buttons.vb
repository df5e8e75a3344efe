Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

#Region "表格"
    ''' <summary>
    ''' A double click on a header sorts the grid by that column; on a row it shows the
    ''' attachments of the row's flow card.
    ''' </summary>
    Private Sub vsContent_DblClick(sender As Object, e As AxFPUSpreadADO._DSpreadEvents_DblClickEvent) Handles vsContent.DblClick, vsContent2.DblClick, vsContent3.DblClick
        Dim vs As AxFPUSpreadADO.AxfpSpread = DirectCast(sender, AxFPUSpreadADO.AxfpSpread)
        If e.Row <= 0 Then
            If _rowSorter Is Nothing Then _rowSorter = New BFO.DBGridUtil.RowSorter
            _rowSorter.Sort(vs, e.Col, GetState_vsContent(vs))
            Return
        End If
        If e.Row > vs.DataRowCnt Then Return
        OpenFJ(vs)
    End Sub

    ''' <summary>F6 on a cell opens the source bill of the number in it.</summary>
    Private Sub vsContent_KeyDownEvent(sender As Object, e As AxFPUSpreadADO.CellKeyEventArgs) Handles vsContent.KeyDownEvent, vsContent2.KeyDownEvent, vsContent3.KeyDownEvent
        Dim vs As AxFPUSpreadADO.AxfpSpread = DirectCast(sender, AxFPUSpreadADO.AxfpSpread)
        vs.Col = vs.ActiveCol
        Select Case e.KeyCode
            Case Keys.F6
                JYPublicBase.modBillFunc.SetGridCellF6(vs, e, vs.DataField)
        End Select
    End Sub

    ''' <summary>
    ''' The rows a button of a grid acts on: the ticked ones (FSel), else (activeIfNone) the
    ''' active row; bottom first, so a deleted row does not move the ones still to come.
    ''' </summary>
    Private Function GetSelRows(vs As AxFPUSpreadADO.AxfpSpread, Optional activeIfNone As Boolean = True) As List(Of Integer)
        Dim rows As New List(Of Integer)
        Dim colSel As Integer = vs.GetColOrder("FSel")
        For r As Integer = vs.DataRowCnt To 1 Step -1
            If colSel > 0 AndAlso vs.Int(colSel, r) = 1 Then rows.Add(r)
        Next
        If rows.Count = 0 AndAlso activeIfNone AndAlso vs.ActiveRow > 0 AndAlso vs.ActiveRow <= vs.DataRowCnt Then rows.Add(vs.ActiveRow)
        Return rows
    End Function
#End Region

#Region "更新 删除"
    ''' <summary>
    ''' Saves the edit panel of a step into the grid's active row. On the complete grid the
    ''' quantities, reasons and receiver go with it, and a confirmed completion's detail
    ''' (ICMakeFlowEntryMX, FIDWG) is updated after the hook, which may add to or veto it.
    ''' </summary>
    Private Sub btn_update_Click(sender As Object, e As EventArgs) Handles btn_update.Click, btn_update2.Click, btn_update3.Click
        Dim btn As Button = DirectCast(sender, Button)
        Dim state As EGxState = EGxState.Start
        If btn Is btn_update2 Then state = EGxState.Pause
        If btn Is btn_update3 Then state = EGxState.Complete
        If UpdatePanelRow(btn, state, True) IsNot Nothing AndAlso mnuUpdateRefresh.Checked Then RefreshData(state)
    End Sub

    Private Function UpdatePanelRow(btn As Button, state As EGxState, hasSound As Boolean) As BFO.Dictionary
        Dim vs As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent(state)
        Dim oDict As BFO.Dictionary
        Dim toMX As Tbl.T_GxTime.ConfirmData = Nothing
        ' Only the pause panel has a pause-reason box; the other rows keep their own.
        Dim keepZTYY As New TextBox
        If vs.ActiveRow > 0 Then keepZTYY.Text = vs.Txt("FPauseYY1", vs.ActiveRow)
        Select Case state
            Case EGxState.Start
                oDict = stepStart.SaveUpdatePanel_StartPause(vs, keepZTYY, txt_FGXCode, lbl_FGXName, txt_FSubGroup1, txt_FSeqNo, txt_FJTNumber.Text, txt_FMinuteYC,
                                                             txt_FNote, hasSound, txt_FEntryText31, txt_FQtyJH, txt_FJJR, dtp_FEntryDate1, Nothing, Nothing, Nothing)
            Case EGxState.Pause
                oDict = stepPause.SaveUpdatePanel_StartPause(vs, txt_ZTYY, txt_FGXCode2, lbl_FGXName2, txt_FSubGroup2, txt_FSeqNo2, txt_FJTNumber2.Text, txt_FMinuteYC2,
                                                             txt_FNote2, hasSound, txt_FEntryText32, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case Else
                toMX = New Tbl.T_GxTime.ConfirmData With {.FQtyLP = CDec(Val(txt_FQtyLP3.Text)), .FQtyBLP = CDec(Val(txt_FQtyBLP3.Text)),
                    .FQtyBLPTZ = CDec(Val(txt_FQtyBLPTZ3.Text)), .FBLYY = txt_FBLYY3.Text, .FBLYYTZ = txt_FBLYYTZ3.Text, .FJSR = txt_FJSR3.Text,
                    .FDateJS = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)}
                oDict = stepEnd.SaveUpdatePanel_StartPause(vs, keepZTYY, txt_FGXCode3, lbl_FGXName3, txt_FSubGroup3, txt_FSeqNo3, txt_FJTNumber3.Text, txt_FMinuteYC3,
                                                           txt_FNote3, hasSound, txt_FEntryText33, Nothing, Nothing, Nothing, txt_FEntryNum13, txt_FEntryText43, toMX)
        End Select
        If oDict Is Nothing Then Return Nothing

        Dim uDict As New BFO.Dictionary
        If toMX IsNot Nothing Then
            uDict("FQtyLP") = toMX.FQtyLP
            uDict("FQtyBLP") = toMX.FQtyBLP
            uDict("FQtyBLPTZ") = toMX.FQtyBLPTZ
            uDict("FBLYY") = toMX.FBLYY
            uDict("FJSR") = toMX.FJSR
            If Not String.IsNullOrEmpty(toMX.FJSR) Then uDict("FDateJS") = toMX.FDateJS
        End If
        If g_TOPExFunc_SubFunc IsNot Nothing Then
            If Not g_TOPExFunc_SubFunc.ButtonClick_SaveAfter_UpdateBefore(btn, state, oDict, uDict) Then Return oDict
        End If
        Dim FIDWG As Integer = oDict.Int("FIDWG")
        If state = EGxState.Complete AndAlso FIDWG > 0 AndAlso uDict.Count > 0 Then
            Tbl.ICMakeFlowEntryMX.UpdateOne(FIDWG, uDict)
        End If
        Return oDict
    End Function

    ''' <summary>
    ''' Deletes the ticked rows of a grid (else its active row) after a Yes; only a row that is the
    ''' last of its bill/employee/step may go. On the complete grid the completion is cancelled
    ''' first (CancelComplete: the detail goes, the rollup is redone, the cycle's rows are
    ''' unlinked); the row before the deleted one becomes the last one again.
    ''' </summary>
    Private Sub btn_delete_Click(sender As Object, e As EventArgs) Handles btn_delete.Click, btn_delete2.Click, btn_delete3.Click
        Dim state As EGxState = EGxState.Start
        If sender Is btn_delete2 Then state = EGxState.Pause
        If sender Is btn_delete3 Then state = EGxState.Complete
        Dim vs As AxFPUSpreadADO.AxfpSpread = GetCurrent_vsContent(state)
        Dim rows As List(Of Integer) = GetSelRows(vs)
        If rows.Count = 0 Then
            BFO.Toast.ShowError(vs, "请选择一行数据", 3000, True)
            Return
        End If
        If MyEnv.MessageBox.Question_YesNo("请确认是否删除选中数据?", "GXSMDel" & CInt(state)) <> DialogResult.Yes Then Return

        Dim cnt As Integer = 0
        For Each r As Integer In rows
            Dim oDict As BFO.Dictionary = BFO.DBGridUtil.GetGridRowData(vs, r)
            Dim t As New Tbl.T_GxTime(oDict)
            If state <> EGxState.Complete OrElse oDict.Int("FIDWG") <= 0 Then
                If Not stepStart._CheckUnallowUpdate(t.FGXCode, t.FJTNumber, t.FBillNo, t.FEmpCode, t.FSubGroup, t.FSeqNo, oDict.Txt("FGXName"), oDict.Int("FID"), True) Then Continue For
            End If
            DeleteLine(r, False, state, vs, Nothing, oDict)
            Dim prevState As EGxState
            Tbl.T_GxTime.SetLastRow(t.FJTNumber, t.FBillNo, t.FEmpCode, t.FGXCode, t.FSubGroup, t.FSeqNo, 0, oDict.Int("FID"), True, prevState)
            cnt += 1
        Next
        If cnt > 0 Then RefreshData(EGxState.None)
    End Sub
#End Region

#Region "批量"
    ''' <summary>
    ''' Scans each ticked row of a grid into a step, as a scan of its bill
    ''' would be, with the row's step, machine, group and sequence. A row in the wrong state is
    ''' refused by the step's own check (a toast) and the others go on. Returns the rows saved.
    ''' </summary>
    Private Function BatchScan(btn As Button, vs As AxFPUSpreadADO.AxfpSpread, toStep As EntryStep, Optional FGXCode As String = Nothing) As Integer
        Dim rows As List(Of Integer) = GetSelRows(vs, False)
        If rows.Count = 0 Then
            BFO.Toast.ShowError(vs, "请勾选要处理的行", 3000, True)
            Return 0
        End If
        Dim preset As FrmBatchInput.PresetValue = Nothing
        If g_TOPExFunc_SubFunc IsNot Nothing Then
            preset = g_TOPExFunc_SubFunc.ButtonClick_LoadPreset(btn)
            If preset IsNot Nothing AndAlso Not preset.ResFlag Then Return 0
        End If
        Dim cnt As Integer = 0
        rows.Reverse()
        For Each r As Integer In rows
            vs.Row = r
            Dim t As New Tbl.T_GxTime(vs)
            If FGXCode IsNot Nothing Then
                t.FGXCode = FGXCode
                t.FJTNumber = Nothing
            End If
            Dim FBillNo As String = t.FBillNo, FEmpCode As String = If(FGXCode Is Nothing, t.FEmpCode, txtEmpCode.Text)
            Dim gxName As String = Nothing, qtyDD As String = Nothing, cmb As String = cmb_gx.Text
            If toStep.ScanSaveOne(cmb, btn.Text, FBillNo, FEmpCode, gxName, qtyDD, Nothing, False, preset, True, t) Then cnt += 1
        Next
        RefreshData(EGxState.None)
        If cnt > 0 Then BFO.Toast.ShowSuccess(vs, String.Format("{0}：{1} 行", btn.Text, cnt), 3000, True)
        Return cnt
    End Function

    Private Sub btn_BatchPause_Click(sender As Object, e As EventArgs) Handles btn_BatchPause.Click
        BatchScan(btn_BatchPause, vsContent, stepPause)
    End Sub

    Private Sub btn_BatchCompleted_Click(sender As Object, e As EventArgs) Handles btn_BatchCompleted.Click
        BatchScan(btn_BatchCompleted, vsContent, stepEnd)
    End Sub

    Private Sub btn_BatchStart_Click(sender As Object, e As EventArgs) Handles btn_BatchStart.Click
        BatchScan(btn_BatchStart, vsContent2, stepStart)
    End Sub

    ''' <summary>
    ''' Starts the step chosen in cmb_gx for the current employee on the bills of the ticked
    ''' completions of the previous step (the list 仅待启动上个工序 shows).
    ''' </summary>
    Private Sub btn_NextBatchStart_Click(sender As Object, e As EventArgs) Handles btn_NextBatchStart.Click
        Dim cur As BFO.Item(Of String) = TryCast(cmb_gx.SelectedItem, BFO.Item(Of String))
        If cur Is Nothing Then
            BFO.Toast.ShowWarning(cmb_gx, "请选择工序", 3000, True)
            Return
        End If
        BatchScan(btn_NextBatchStart, vsContent3, stepStart, cur.Value)
    End Sub

    Private Sub rdo_prevGx_CheckedChanged_NextBatch(sender As Object, e As EventArgs) Handles rdo_prevGx.CheckedChanged
        btn_NextBatchStart.Visible = rdo_prevGx.Checked
    End Sub

    ''' <summary>
    ''' 组更新: the start panel's values go into every ticked row of the start grid.
    ''' </summary>
    Private Sub btn_BatchUpdate_Click(sender As Object, e As EventArgs) Handles btn_BatchUpdate.Click
        Dim rows As List(Of Integer) = GetSelRows(vsContent, False)
        If rows.Count = 0 Then
            BFO.Toast.ShowError(vsContent, "请勾选要处理的行", 3000, True)
            Return
        End If
        ' Each save may reload the grid, so the rows are taken by FID.
        Dim fids As New List(Of Integer)
        For Each r As Integer In rows
            fids.Add(vsContent.Int("FID", r))
        Next
        For Each fid As Integer In fids
            For r As Integer = 1 To vsContent.DataRowCnt
                If vsContent.Int("FID", r) = fid Then
                    vsContent.SetActiveCell(1, r)
                    UpdatePanelRow(btn_BatchUpdate, EGxState.Start, False)
                    Exit For
                End If
            Next
        Next
        RefreshData(EGxState.Start)
    End Sub

    ''' <summary>
    ''' 批量审批 (FGxTimeCompletedConfirm): each ticked completion without its detail gets it, with
    ''' the quantities entered on the row, or as a scan would work them out when none were.
    ''' </summary>
    Private Sub btn_BatchSubmitMX_Click(sender As Object, e As EventArgs) Handles btn_BatchSubmitMX.Click
        Dim rows As List(Of Integer) = GetSelRows(vsContent3, False)
        Dim cnt As Integer = 0
        Dim now As Date = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
        rows.Reverse()
        For Each r As Integer In rows
            Dim oDict As BFO.Dictionary = BFO.DBGridUtil.GetGridRowData(vsContent3, r)
            If oDict.Int("FIDWG") > 0 Then Continue For
            Dim t As New Tbl.T_GxTime(oDict)
            t.FID = oDict.Int("FID")
            If t.LoadConfirmData() IsNot Nothing AndAlso t.ToMX.FQtyJH = 0 Then t.ToMX = Nothing
            Dim flow As New Tbl.ICMakeFlow(t.FBillNo, MyEnv.oConn)
            Dim entry As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(flow.FInterID, t.FGXCode)
            If entry Is Nothing Then
                BFO.Toast.ShowError(String.Format("当前流程单 {0} 无 {1} 工序", t.FBillNo, t.FGXCode), 5000, True)
                Continue For
            End If
            If stepEnd.ConfirmCompleted(entry, t, t.FJTNumber, t.FEntryText3, now, Nothing) IsNot Nothing Then cnt += 1
        Next
        If cnt > 0 Then RefreshData(EGxState.Complete)
        BFO.Toast.ShowInfo(vsContent3, String.Format("审批完工 {0} 行", cnt), 3000, True)
    End Sub
#End Region

#Region "打印"
    ''' <summary>委外打印 / 预览打印: the ticked rows of the start / complete grid, as 套打预览.</summary>
    Private Sub btn_print_Click(sender As Object, e As EventArgs) Handles btn_print.Click, btn_print3.Click
        If Not CheckAccessRight(GetDBConn(), "SYERP", "tblupd", "Preview") Then Return
        PreviewBill(If(sender Is btn_print3, EGxState.Complete, EGxState.Start))
    End Sub
#End Region

#Region "任务"
    ''' <summary>
    ''' 任务列表: the completions handed to the current employee (FJSR); the one picked becomes the
    ''' task that 任务转送 (btn_JsChange) hands on, and the label shows it.
    ''' </summary>
    Private Sub btn_EmpJsCount_Click(sender As Object, e As EventArgs) Handles btn_EmpJsCount.Click
        Dim sql As String = "select mx.FID, v1.FBillNo, mx.FItemIDNumber as FGXCode, mx.FItemIDName as FGXName, mx.FQtyLP, mx.FEntryText2 as FEmpName, mx.FDateJS" &
            " from ICMakeFlowEntryMX mx inner join ICMakeFlow v1 on v1.FInterID=mx.FInterID where mx.FJSR=@p0"
        Dim dt As DataTable
        If chkusedate.Checked Then
            dt = ReadTable(sql & " and mx.FDateJS>=@p1 and mx.FDateJS<@p2 order by mx.FDateJS", If(currentEmp.FEmpName, ""), FDate1.Value.Date, FDate2.Value.Date.AddDays(1))
        Else
            dt = ReadTable(sql & " order by mx.FDateJS", If(currentEmp.FEmpName, ""))
        End If
        Dim rows As New BFO.Vector
        For Each dr As DataRow In dt.Rows
            Dim d As New BFO.Dictionary
            For Each col As DataColumn In dt.Columns
                d(col.ColumnName) = If(TypeOf dr(col) Is DBNull, Nothing, dr(col))
            Next
            rows.Add(d)
        Next
        Dim cols As New List(Of BFO.Tbl.T_TblListTitle)
        For Each c As String() In {({"FBillNo", "流程单号"}), ({"FGXCode", "工序代码"}), ({"FGXName", "工序名称"}), ({"FQtyLP", "合格数量"}), ({"FEmpName", "职员"}), ({"FDateJS", "接收时间"})}
            cols.Add(New BFO.Tbl.T_TblListTitle With {.FRepFld = c(0), .FRepCap = c(1), .FRepWid = 2})
        Next
        Dim sel As BFO.Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTJS", "任务列表", rows, cols, Nothing)
        If sel Is Nothing Then Return
        currentEntryMx = New MakeFlowEntryMX With {.FID = sel.Int("FID"), .FJSR = currentEmp.FEmpName}
        Label_Js_task.Text = String.Format("任务:{0} {1}", sel.Txt("FBillNo"), sel.Txt("FGXName"))
        Label_Js_task.Visible = True
    End Sub

    ''' <summary>任务转送: the task picked is handed on to another employee.</summary>
    Private Sub btn_JsChange_Click(sender As Object, e As EventArgs) Handles btn_JsChange.Click
        If currentEntryMx Is Nothing OrElse currentEntryMx.FID <= 0 Then
            BFO.Toast.ShowError(btn_JsChange, "请先在任务列表中选择任务", 3000, True)
            Return
        End If
        Dim sel As BFO.Dictionary = g_oSel.ShowSelect("SelEmp", GetDBConn(), GetDbConnLoc(), "", False, 0, "", g_UserID)
        If sel Is Nothing Then Return
        Tbl.ICMakeFlowEntryMX.Update_Change_FJSR_By_FID(currentEntryMx.FID, sel.Txt("FName"))
        BFO.Toast.ShowSuccess(btn_JsChange, "任务已转送给 " & sel.Txt("FName"), 3000, True)
        ClearJsTask()
        SetCurrentEmp(currentEmp.FEmpCode)
    End Sub
#End Region

#Region "选择 输入"
    ''' <summary>Double click or F7 on a step box: the steps of cmb_gx; the name goes to the panel.</summary>
    Private Sub txt_FGXCode_DoubleClick(sender As Object, e As EventArgs) Handles txt_FGXCode.DoubleClick, txt_FGXCode2.DoubleClick, txt_FGXCode3.DoubleClick
        Dim rows As New BFO.Vector
        For Each o As Object In cmb_gx.Items
            Dim item As BFO.Item(Of String) = DirectCast(o, BFO.Item(Of String))
            Dim d As New BFO.Dictionary
            d("FNumber") = item.Value
            d("FName") = item.Label
            rows.Add(d)
        Next
        Dim cols As New List(Of BFO.Tbl.T_TblListTitle)
        cols.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序代码", .FRepFld = "FNumber", .FRepWid = 2})
        cols.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序名称", .FRepFld = "FName", .FRepWid = 2})
        Dim sel As BFO.Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTGX", "选择工序", rows, cols, Nothing)
        If sel Is Nothing Then Return
        DirectCast(sender, TextBox).Text = sel.Txt("FNumber")
        Dim lbl As Label = If(sender Is txt_FGXCode, lbl_FGXName, If(sender Is txt_FGXCode2, lbl_FGXName2, lbl_FGXName3))
        lbl.Text = sel.Txt("FName")
    End Sub

    ''' <summary>Double click or F7 on a machine box: the machines (t_gxJTEquipment).</summary>
    Private Sub txt_FJTNumber_DoubleClick(sender As Object, e As EventArgs) Handles txt_FJTNumber.DoubleClick, txt_FJTNumber2.DoubleClick, txt_FJTNumber3.DoubleClick
        Dim sel As BFO.Dictionary = g_oSel.ShowSelectStatic(MyEnv.oConn, "SelDTZTJT", "选择机台", Tbl.T_GxJTEquipment.GetSQL_Select_FName(), "机台编码,机台名称", "1200,1800", True)
        If sel IsNot Nothing Then DirectCast(sender, TextBox).Text = sel.Txt("FNumber")
    End Sub

    ''' <summary>Double click or F7 on the piece-worker or receiver box: an employee's name.</summary>
    Private Sub txt_FJJR_DoubleClick(sender As Object, e As EventArgs) Handles txt_FJJR.DoubleClick, txt_FJSR3.DoubleClick
        Dim sel As BFO.Dictionary = g_oSel.ShowSelect("SelEmp", GetDBConn(), GetDbConnLoc(), "", False, 0, "", g_UserID)
        If sel IsNot Nothing Then DirectCast(sender, TextBox).Text = sel.Txt("FName")
    End Sub

    ''' <summary>Double click or F7 on the pause reason: the reasons kept for the pause panel's step.</summary>
    Private Sub txt_ZTYY_DoubleClick(sender As Object, e As EventArgs) Handles txt_ZTYY.DoubleClick
        Dim dt As DataTable = ReadTable("select t1.FName from T_ItemWB t1 inner join t_item tit on t1.FItemID=tit.FItemID and t1.FItemClassID=tit.FItemClassID" &
                                        " where t1.FItemClassID=4 and tit.FNumber=@p0 order by t1.FID", txt_FGXCode2.Text)
        Dim rows As New BFO.Vector
        For Each dr As DataRow In dt.Rows
            Dim d As New BFO.Dictionary
            d("FName") = DBModule.TxtD(dr, 0)
            rows.Add(d)
        Next
        Dim cols As New List(Of BFO.Tbl.T_TblListTitle)
        cols.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "暂停原因", .FRepFld = "FName", .FRepWid = 4})
        Dim sel As BFO.Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTZTYY", "选择暂停原因", rows, cols, Nothing)
        If sel IsNot Nothing Then txt_ZTYY.Text = sel.Txt("FName")
    End Sub

    ''' <summary>
    ''' Double click or F7 on the defect reason: the reasons of the complete panel's step, several
    ''' with their quantities; the reasons read "name(qty),…" and the defect quantity is their sum.
    ''' </summary>
    Private Sub txt_FBLYY3_DoubleClick(sender As Object, e As EventArgs) Handles txt_FBLYY3.DoubleClick
        Dim oVect As BFO.Vector = g_oSel.ShowSelectStaticMult(GetDBConn(), "SelFBLYY", "选择不良原因",
                                                "select tit.FNumber as fitemidnumber,tit.FName as fitemidname,t1.Fname,'' as FQty,'' as FSel" &
                                                " from T_ItemWB t1" &
                                                " left join t_item tit on t1.FItemID = tit.FItemID and t1.FItemClassID = tit.FItemClassID" &
                                                " where 1=1 and t1.FItemClassID =4 and tit.FNumber ='" & Replace(txt_FGXCode3.Text, "'", "''") & "'" & " order by t1.FID",
                                                "工序代码,工序名称,不良原因,数量,选择", "500,600,1000,800,300", False, "", 0, g_UserID, Nothing)
        If oVect Is Nothing Then Return
        Dim qty As Double = 0
        Dim result As String = String.Empty
        For i As Integer = 1 To oVect.UBound
            Dim dct As BFO.Dictionary = oVect.Item(i)
            qty += Val(dct("FQty"))
            If result <> "" Then result &= ","
            result &= dct("FName") & "(" & Val(dct("FQty")) & ")"
        Next
        txt_FBLYY3.Text = result
        txt_FQtyBLP3.Text = qty
    End Sub

    Private Sub txt_Picker_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FGXCode.KeyDown, txt_FGXCode2.KeyDown, txt_FGXCode3.KeyDown,
        txt_FJTNumber.KeyDown, txt_FJTNumber2.KeyDown, txt_FJTNumber3.KeyDown, txt_FJJR.KeyDown, txt_FJSR3.KeyDown, txt_ZTYY.KeyDown, txt_FBLYY3.KeyDown
        If e.KeyCode <> Keys.F7 Then Return
        If sender Is txt_FGXCode OrElse sender Is txt_FGXCode2 OrElse sender Is txt_FGXCode3 Then
            txt_FGXCode_DoubleClick(sender, e)
        ElseIf sender Is txt_FJTNumber OrElse sender Is txt_FJTNumber2 OrElse sender Is txt_FJTNumber3 Then
            txt_FJTNumber_DoubleClick(sender, e)
        ElseIf sender Is txt_ZTYY Then
            txt_ZTYY_DoubleClick(sender, e)
        ElseIf sender Is txt_FBLYY3 Then
            txt_FBLYY3_DoubleClick(sender, e)
        Else
            txt_FJJR_DoubleClick(sender, e)
        End If
    End Sub

    ''' <summary>Number boxes take only the keys of a number.</summary>
    Private Sub txt_Number_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FEntryNum13.KeyPress, txt_FJTNumber3.KeyPress, txt_FMinuteYC.KeyPress,
        txt_FMinuteYC2.KeyPress, txt_FMinuteYC3.KeyPress, txt_FQtyBLP3.KeyPress, txt_FQtyLP3.KeyPress
        If Not BFO.KeyUtil.KeyPressOnlyFloat(DirectCast(sender, TextBox), e) Then e.Handled = True
    End Sub
#End Region

End Class
