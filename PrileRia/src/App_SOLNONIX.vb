' Customises the scan-entry form frmBillJXCEntryDTZT through SubFunc overrides. The constructor
' sets the date range and hides some controls. Double-clicking the note box opens a material
' dialog for the selected grid row's flow card. The scan-save hook checks the process against the
' flow card and may show frmApp_SOLNONIX for the "贴片" process at start or completion. It then
' checks earlier uncompleted work, saves the time row, confirms completion and refreshes the step
' grids. Both overrides return False on every path; the scan hook reports success through ScanRes.
Imports PrileRia.Tbl

Class App_SOLNONIX
    Inherits SubFunc

    Private Const C_Contact = "张三"

    ''' <summary>
    ''' Sets the filter range to one month back through now; for example, Now on 15 March gives
    ''' FDate1 15 February. It hides the planned-quantity label, its box and the update button.
    ''' </summary>
    Sub New(parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
        parent.FDate1.Value = DateAdd("M", -1, Now)
        parent.FDate2.Value = Now
        parent.Label13.Visible = False
        parent.txt_FQtyJH.Visible = False
        parent.btn_update.Visible = False
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, for example O'Neil
    ''' becomes O''Neil. Nothing is returned unchanged, and String.Format renders it as empty.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

    Public Overrides Function txt_FNote2_DoubleClick_Before(vsContent As AxFPUSpreadADO.AxfpSpread, txt_FNote2 As TextBox, e As EventArgs) As Boolean
        ' ActiveRow below 1 means no data row is selected, so a warning is shown and nothing else
        ' runs.
        If vsContent.ActiveRow < 1 Then
            MyEnv.MessageBox.Show("请选中一行", MessageBoxIcon.Warning) : Return False
        End If
        ' Points Row at the selected row before the bill number and process name are read by
        ' column name.
        vsContent.Row = vsContent.ActiveRow
        Dim colFBillNo = vsContent.GetColOrder("FBillNo")
        Dim colFGXName = vsContent.GetColOrder("FGXName")
        Dim FBillNo As String = vsContent.Txt(colFBillNo)
        Dim FGXName As String = vsContent.Txt(colFGXName)
        Dim sql = String.Format("select FMoInterID, FMoEntryID from ICMakeFlow where FBillNo='{0}'", SqlText(FBillNo))
        Dim tt = MyEnv.oConn.Execute(sql)
        ' Only the first ICMakeFlow row for the bill is used. An unknown bill number does nothing
        ' and shows no message.
        If tt.Rows.Count > 0 Then
            Dim rr = tt.Rows(0)
            Using frmWT2 = New frmApp_BelneNorSC2(MyEnv, IntD(rr, 0), IntD(rr, 1), FGXName, frmApp_BelneNorSC2.ModeE.WL)
                frmWT2.InitData()
                ' The note text is replaced only when the dialog closes with OK; cancelling leaves
                ' it as it was.
                If frmWT2.ShowDialog = Windows.Forms.DialogResult.OK Then
                    txt_FNote2.Text = frmWT2.GetWLStr()
                End If
            End Using
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reloads ticGx from FGXCode when a code is present; otherwise the existing ticGx is used.
    ''' Three conditions must all hold: the process name is "贴片", this employee has a t_gxtime row
    ''' for the bill with FAction=1 and FIDWG &lt;= 0, and the bill exists in ICMakeFlow. Then
    ''' frmApp_SOLNONIX is shown and False is returned, whatever the dialog result. Every other case
    ''' returns True.
    ''' </summary>
    Private Function ShowTPDialog(timeItem As T_GxTime) As Boolean
        If Not String.IsNullOrEmpty(timeItem.FGXCode) Then timeItem.ticGx = New T_ICItem(0, timeItem.FGXCode, Nothing, MyEnv.oConn)
        Select Case timeItem.ticGx.FName
            Case "贴片"
                Dim sqlQtyCY = String.Format("select 1 from t_gxtime where FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FAction=1", SqlText(timeItem.FBillNo), SqlText(timeItem.FEmpCode))
                Dim ttQtyCY = MyEnv.oConn.Execute(sqlQtyCY)
                If ttQtyCY.Rows.Count > 0 Then
                    Dim tt = MyEnv.oConn.Execute(String.Format("select 1 from ICMakeFlow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                    If tt.Rows.Count > 0 Then
                        '中途贴片或已放入产旬料盒,判断是否选择低温锡膏品(当前单号)
                        Using frmSOLNONIX = New frmApp_SOLNONIX(MyEnv, timeItem.FBillNo)
                            frmSOLNONIX.InitData()
                            frmSOLNONIX.ShowDialog()
                            Return False
                        End Using
                    End If
                End If
        End Select
        Return True
    End Function

    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(pStep As frmBillJXCEntryDTZT.EntryStep, timeItem As T_GxTime, vecUncompleted As BFO.Vector, ByRef txtscanzj As String, IsBatchAuto As Boolean, ByRef lblGXName As String, ByRef lbl_FQtyDD As String, refreshStartPause As Boolean, presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        Dim FAction = pStep.FAction
        ' A Nothing process code aborts silently. An empty code aborts with a toast only on Start;
        ' for other actions it continues.
        If timeItem.FGXCode Is Nothing Then Return False
        If FAction = EGxState.Start AndAlso String.IsNullOrEmpty(timeItem.FGXCode) Then BFO.Toast.ShowError("请先选择工序", 5000, True) : Return False

        Dim icmf1 = New ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)
        Dim mfEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(icmf1.FInterID, timeItem.FGXCode)
        ' The bill has no entry for this process. Batch mode reports this as a toast and manual
        ' mode as a modal dialog, and both clear the scanned text.
        If mfEntry Is Nothing Then
            PlayWavSound(PlayWavTag.撤销)
            Dim msg = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
            If IsBatchAuto Then
                BFO.Toast.ShowError(msg, 5000, True)
            Else
                BFO.FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
            End If
            txtscanzj = String.Empty
            Return False
        End If

        Select Case FAction
            Case EGxState.Start
                ' On Start the "贴片" dialog gate runs before the uncompleted-work check, and a
                ' False result stops the save.
                If ShowTPDialog(timeItem) = False Then Return False
        End Select

        Dim FIDXGStart = -1
        If pStep._CheckPrevUncompleted(txtscanzj.Trim, timeItem, mfEntry.Gx.FGXName, timeItem.FJTNumber, FIDXGStart, 0, IsBatchAuto) = False Then
            txtscanzj = String.Empty : Return False
        End If

        lblGXName = mfEntry.Gx.FGXName
        lbl_FQtyDD = icmf1.FQtyDD.ToString

        ' Database time, not local time. It is passed to both the save and the completion
        ' confirmation.
        Dim operDate As DateTime = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
        '不是拒绝再次扫描工序打卡，保存到未完工的明细里，保存一条新的时间段记录
        Dim lastRow As Integer = 0

        Dim emp As New T_Emp(0, timeItem.FEmpCode, True)
        ' Falls back to the employee's machine number, then lets Check_Emp_Next_FJTNumber settle
        ' the final value for this action.
        If timeItem.FJTNumber Is Nothing Then timeItem.FJTNumber = emp.FJTNumber
        timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode, timeItem.FJTNumber, FAction)
        Select Case FAction
            Case EGxState.Complete
                Dim bZero = timeItem.IsZeroHour_GxHour_FHourSJ(BFO.DBUtil.GetDBDateTime(MyEnv.oConn))
                ' A warning only; the completion still proceeds.
                If bZero Then BFO.Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000, True)
                If Not String.IsNullOrEmpty(timeItem.FGXCode) Then timeItem.ticGx = New T_ICItem(0, timeItem.FGXCode, Nothing, MyEnv.oConn)
                Select Case timeItem.ticGx.FName
                    Case "贴片"
                        Dim sqlQtyCY = String.Format("select 1 from t_gxtime where FBillNo ='{0}' And FEmpCode ='{1}' and FIDWG <= 0 and FAction=1", SqlText(timeItem.FBillNo), SqlText(timeItem.FEmpCode))
                        Dim ttQtyCY = MyEnv.oConn.Execute(sqlQtyCY)
                        If ttQtyCY.Rows.Count > 0 Then
                            Dim tt = MyEnv.oConn.Execute(String.Format("select 1 from ICMakeFlow where FBillNo='{0}'", SqlText(timeItem.FBillNo)))
                            If tt.Rows.Count > 0 Then
                                '中途贴片或已放入产旬料盒,判断是否选择低温锡膏品(当前单号)
                                Dim sql = $"select a.FID,tic.FNumber,tic.FName,a.fsSetPos,a.FTPStatus from XRXFDLog a inner join t_icitem tic on tic.FNumber=a.seqMemo where a.JobRevision = '{SqlText(timeItem.FBillNo)}' and FTPStatus<>1"
                                Dim dt = MyEnv.oConn.Execute(sql)
                                If dt.Rows.Count > 0 Then
                                    BFO.Toast.ShowError("部分物料未扫描完工", 5000, True)
                                    Using frmSOLNONIX = New frmApp_SOLNONIX(MyEnv, timeItem.FBillNo)
                                        frmSOLNONIX.InitData()
                                        If frmSOLNONIX.ShowDialog() <> DialogResult.OK Then
                                            Return False
                                        End If
                                    End Using
                                End If
                            End If
                        End If
                End Select
        End Select

        Dim FQtyLP_Prev As Double = 0
        Dim timePrevComplete = timeItem.GetPrevGxCompleteItem
        If timePrevComplete IsNot Nothing Then
            ' The FEntryText3 value is copied from the previous completed process only when the
            ' custom settings link that field.
            If parent._customSet IsNot Nothing AndAlso parent._customSet.IsLinkPrevGx("FEntryText3") Then
                timeItem.FEntryText3 = timePrevComplete.FEntryText3
            End If
            If FAction = EGxState.Start Then FQtyLP_Prev = ICMakeFlowEntryMX.Get_FQtyLP(timePrevComplete.FIDWG)
        Else
            FQtyLP_Prev = Math.Max(mfEntry.FQtyJH - mfEntry.FQtyLP, 0)
        End If

        ' Writes the new time record and grid row; the returned dictionary holds the saved row's
        ' values, including FID.
        Dim dicNew = pStep._SaveOne(pStep.vsContent, Nothing, 0, Nothing, timeItem, emp, mfEntry.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo, timeItem.FQtyJH, operDate, lastRow, presetValue)
        ScanRes = True

        'FAction : 0上班 1拿料 2开工 3完工 4下班
        Select Case FAction
            Case EGxState.Complete
                '完工时，需要扣减良品数
                ' When the global confirmation setting is on, completion is not confirmed here.
                If Not T_GxTime.FGxTimeCompletedConfirm Then
                    ' If no confirmation record comes back, ScanRes is set to False, but the time
                    ' row saved above remains.
                    Dim itemMX = pStep.ConfirmCompleted(mfEntry, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, operDate, presetValue, -1)
                    If itemMX IsNot Nothing Then
                        PlayWavSound(PlayWavTag.红包)
                        ' FIDWG ties this time row to its confirmation record. The grid row is
                        ' then updated in place by lastRow.
                        dicNew("FIDWG") = itemMX.FID '记录是哪次完工确认
                        dicNew("FQtyLP") = itemMX.FQtyLP
                        BFO.DBGridUtil.SetGridRowData(pStep.vsContent, lastRow, dicNew)
                        ' Reloads the start, pause and end step grids so they show the new state.
                        If refreshStartPause Then
                            parent.stepStart.LoadData()
                            parent.stepPause.LoadData()
                            parent.stepEnd.LoadData()
                        End If
                    Else
                        ScanRes = False
                    End If
                End If
            Case Else
                If refreshStartPause Then
                    parent.stepStart.LoadData()
                    parent.stepPause.LoadData()
                    parent.stepEnd.LoadData()
                    ' Finds the previous uncompleted record before the new FID and refreshes the
                    ' view for that record's action.
                    Dim timePrevStart = timeItem.GetPrevLast_Uncompleted(dicNew.Int("FID"))
                    If timePrevStart IsNot Nothing Then parent.RefreshData(CType(timePrevStart.FAction, EGxState))
                End If

                If FAction = EGxState.Start Then parent.ReStartTimer_OfficeWork(True)
                PlayWavSound(PlayWavTag.铃)
                Select Case FAction
                    ' A second "贴片" check after the save, with its result ignored. Its queries now
                    ' run against data that includes the row just written.
                    Case EGxState.Start : ShowTPDialog(timeItem)
                End Select
        End Select
        ' The scanned text is cleared for the next scan.
        txtscanzj = String.Empty : Return False
    End Function

End Class
