''' <summary>
''' App扫描
''' </summary>
Friend Class App_LJ
    Inherits SubFunc

    Friend Sub New(ByVal parent As frmBillJXCEntryDTZT)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Runs one scan for a process step before saving. It validates the operation and checks
    ''' earlier uncompleted records through pStep._CheckPrevUncompleted. It then fills the label
    ''' outputs, picks the workstation, and for some completions opens a frmApp_LJ dialog. After
    ''' that it saves a row through pStep._SaveOne and either confirms completion or reloads the
    ''' step lists. Every path returns False, so callers read the outcome from ScanRes.
    ''' </summary>
    Public Overrides Function ScanSaveOne_PrevUncompleted_SaveBefore(ByVal pStep As frmBillJXCEntryDTZT.EntryStep, ByVal timeItem As Tbl.T_GxTime, ByVal vecUncompleted As BFO.Vector, ByRef txtscanzj As String, ByVal IsBatchAuto As Boolean, ByRef lblGXName As String, ByRef lbl_FQtyDD As String, ByVal refreshStartPause As Boolean, ByVal presetValue As FrmBatchInput.PresetValue, ByRef ScanRes As Boolean) As Boolean
        Dim FAction As Integer = pStep.FAction
        ' When FGXCode is Nothing the method does nothing and the scan text is kept. An empty code
        ' is rejected only for Start; other actions go on to the flow-entry lookup with it.
        If Not timeItem.FGXCode Is Nothing Then
            If FAction = EGxState.Start Then
                If String.IsNullOrEmpty(timeItem.FGXCode) Then
                    BFO.Toast.ShowError("请先选择工序")
                    Return False
                End If
            End If

            Dim mkf As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)
            Dim mkfEty As Tbl.ICMakeFlowEntry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(mkf.FInterID, timeItem.FGXCode)
            ' Nothing here means the flow sheet has no entry for this process code. Batch mode
            ' shows a toast instead of a blocking dialog, and the scan text is cleared so the next
            ' scan starts fresh.
            If mkfEty Is Nothing Then
                modPubFunc.PlayWavSound(PlayWavTag.撤销)
                Dim msg As String = String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode)
                If IsBatchAuto Then
                    BFO.Toast.ShowError(msg)
                Else
                    BFO.FrmRlt.ShowDialog(msg)
                End If
                txtscanzj = String.Empty
                Return False
            End If

            Dim irowStart As Integer = -1
            ' If the check fails, nothing is saved and only the scan text is cleared below.
            If pStep._CheckPrevUncompleted(txtscanzj.Trim(), timeItem, mkfEty.Gx.FGXName, timeItem.FJTNumber, irowStart, 0, IsBatchAuto) Then

                lblGXName = mkfEty.Gx.FGXName
                lbl_FQtyDD = mkf.FQtyDD.ToString

                ' The time comes from the database server, so the saved row and the completion
                ' confirmation below share one clock.
                Dim operDate As Date = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
                Dim iiRow As Integer = 0
                Dim tEmp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)

                'VS没有指定员工的工位号码,自动取员工的工位号码
                If timeItem.FJTNumber Is Nothing Then
                    timeItem.FJTNumber = tEmp.FJTNumber
                End If
                ' The employee's own workstation is used only when none was given.
                ' Check_Emp_Next_FJTNumber may still replace it depending on the action.
                timeItem.FJTNumber = pStep.Check_Emp_Next_FJTNumber(timeItem.FEmpCode,
                                                                    timeItem.FJTNumber,
                                                                    FAction)

                If FAction = EGxState.Complete Then
                    ' A short actual work time only raises a warning and never stops the
                    ' completion.
                    Dim isZeroHour As Boolean = timeItem.IsZeroHour_GxHour_FHourSJ(BFO.DBUtil.GetDBDateTime(MyEnv.oConn))
                    If isZeroHour Then BFO.Toast.ShowWarning("实际工时低于36秒将不统计工时", 4000)
                    ' With an empty process code, ticGx is not reloaded and whatever it already
                    ' holds is used for the name check.
                    If Not String.IsNullOrEmpty(timeItem.FGXCode) Then
                        timeItem.ticGx = New Tbl.T_ICItem(0, timeItem.FGXCode, Nothing, MyEnv.oConn)
                    End If
                    ' Only these four operation names open the extra dialog, each in its own mode;
                    ' any other name skips it. Cancelling the dialog aborts the scan before
                    ' anything is saved and leaves the scan text as typed.
                    Select Case timeItem.ticGx.FName
                        Case "CNC入库"
                            ' The flow sheet's internal ID is looked up by bill number, with
                            ' single quotes doubled so the number stays one SQL literal.
                            Dim FInterID As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where FBillNo='{0}'", If(timeItem.FBillNo, "").Replace("'", "''"))))
                            Using frm As New frmApp_LJ(MyEnv, FInterID, timeItem.ticGx.FName, frmApp_LJ.ModeE.CNCIn)
                                If Not frm.ShowDialog() = DialogResult.OK Then Return False
                            End Using
                        Case "CNC出库"
                            Dim FInterID As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where FBillNo='{0}'", If(timeItem.FBillNo, "").Replace("'", "''"))))
                            Using frm As New frmApp_LJ(MyEnv, FInterID, timeItem.ticGx.FName, frmApp_LJ.ModeE.CNCOut)
                                If Not frm.ShowDialog() = DialogResult.OK Then Return False
                            End Using
                        Case "模切入库"
                            Dim FInterID As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where FBillNo='{0}'", If(timeItem.FBillNo, "").Replace("'", "''"))))
                            Using frm As New frmApp_LJ(MyEnv, FInterID, timeItem.ticGx.FName, frmApp_LJ.ModeE.MQIn)
                                If Not frm.ShowDialog() = DialogResult.OK Then Return False
                            End Using
                        Case "模切出库"
                            Dim FInterID As Integer = CInt(MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where FBillNo='{0}'", If(timeItem.FBillNo, "").Replace("'", "''"))))
                            Using frm As New frmApp_LJ(MyEnv, FInterID, timeItem.ticGx.FName, frmApp_LJ.ModeE.MQOut)
                                If Not frm.ShowDialog() = DialogResult.OK Then Return False
                            End Using
                    End Select
                End If

                Dim FQtyProcessing As Double = 0
                ' With a previous completed record, FEntryText3 is copied from it when the custom
                ' setting links that field. On Start, the quantity comes from that record's FIDWG
                ' detail. Without a previous record it is planned minus FQtyLP, floored at 0: for
                ' example 100 − 30 gives 70, while 100 − 120 gives 0.
                Dim prevCmpGxTime As Tbl.T_GxTime = timeItem.GetPrevGxCompleteItem
                If Not prevCmpGxTime Is Nothing Then
                    If Not parent._customSet Is Nothing Then
                        If parent._customSet.IsLinkPrevGx("FEntryText3") Then
                            timeItem.FEntryText3 = prevCmpGxTime.FEntryText3
                        End If
                    End If

                    If FAction = EGxState.Start Then
                        FQtyProcessing = Tbl.ICMakeFlowEntryMX.Get_FQtyLP(prevCmpGxTime.FIDWG)
                    End If
                Else
                    FQtyProcessing = Math.Max((mkfEty.FQtyJH - mkfEty.FQtyLP), 0)
                End If

                ' iiRow starts at 0 and is later used as the grid row to overwrite with the
                ' confirmed detail.
                Dim dicNew As BFO.Dictionary = pStep._SaveOne(pStep.vsContent, Nothing, 0, Nothing, timeItem, tEmp, mkfEty.Gx.FGXName, timeItem.FBillNo, timeItem.FBillNo, timeItem.FQtyJH, operDate, iiRow, presetValue)

                ScanRes = True

                If FAction = EGxState.Complete Then
                    If Tbl.T_GxTime.FGxTimeCompletedConfirm Then '生产下线时不弹出确认窗口
                    Else
                        ' A non-Nothing result carries the detail's FID and FQtyLP, which are
                        ' merged into the saved row and written back to grid row iiRow. On Nothing
                        ' the row stays saved but ScanRes turns False.
                        Dim Mk As Tbl.ICMakeFlowEntryMX = pStep.ConfirmCompleted(mkfEty, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, operDate, presetValue, -1)
                        If Not Mk Is Nothing Then
                            modPubFunc.PlayWavSound(PlayWavTag.红包)
                            dicNew("FIDWG") = Mk.FID
                            dicNew("FQtyLP") = Mk.FQtyLP
                            BFO.DBGridUtil.SetGridRowData(pStep.vsContent, iiRow, dicNew)
                            If refreshStartPause Then
                                parent.stepStart.LoadData()
                                parent.stepPause.LoadData()
                                parent.stepEnd.LoadData()
                            End If
                        Else
                            '当状态更新为“完工”时，中间工序必须是已完成，或上下线数量相等 ，才能完成。
                            ScanRes = False
                        End If
                    End If
                Else
                    If refreshStartPause Then
                        parent.stepStart.LoadData()
                        parent.stepPause.LoadData()
                        parent.stepEnd.LoadData()

                        ' The newest earlier uncompleted record is looked up from the new row's
                        ' FID, and the parent refreshes the list for that record's action.
                        Dim timeJs As Tbl.T_GxTime = timeItem.GetPrevLast_Uncompleted(dicNew.Int("FID"))
                        If Not timeJs Is Nothing Then
                            parent.RefreshData(timeJs.FAction)
                        End If
                    End If

                    If FAction = EGxState.Start Then '开工，提示“继续工作”
                        parent.ReStartTimer_OfficeWork(True)
                    End If
                    modPubFunc.PlayWavSound(PlayWavTag.铃)
                End If
            End If
            ' Reached both when the check passes and when it fails. The early returns above, other
            ' than the missing-process branch, leave the text untouched.
            txtscanzj = String.Empty
        End If
        Return False
    End Function

End Class
