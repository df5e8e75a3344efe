Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    Partial Friend Class EntryStep
        ''' <summary>
        ''' The action that saves a scanned bill: a start. Hooks compare it with FAction.
        ''' </summary>
        Friend Const eaSave As Integer = EGxState.Start
    End Class

    ''' <summary>
    ''' Rows of a query whose values are passed as parameters @p0, @p1...
    ''' </summary>
    Private Shared Function ReadTable(sql As String, ParamArray params() As Object) As DataTable
        Return MyEnv.oConn.ExecuteTable(sql, True, params)
    End Function

    ''' <summary>
    ''' The step a grid lists, by its name as in EntryStep.LoadData.
    ''' </summary>
    Private Function GetState_vsContent(vs As AxFPUSpreadADO.AxfpSpread) As EGxState
        Select Case vs.Name
            Case vsContent.Name : Return EGxState.Start
            Case vsContent2.Name : Return EGxState.Pause
            Case vsContent3.Name : Return EGxState.Complete
        End Select
        Return EGxState.None
    End Function

    ''' <summary>
    ''' The grid of a step; with no state given, the grid last clicked (Nothing before any).
    ''' </summary>
    Private Function GetCurrent_vsContent(Optional state As EGxState = EGxState.None) As AxFPUSpreadADO.AxfpSpread
        If state = EGxState.None Then state = _current_panel_index
        Select Case state
            Case EGxState.Start
                Return vsContent
            Case EGxState.Pause
                Return vsContent2
            Case EGxState.Complete
                Return vsContent3
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' A click on a row of one of the three grids: that grid becomes the current one and the
    ''' row fills the step's edit panel. On the complete grid the completion detail
    ''' (ICMakeFlowEntryMX by FIDWG) supplies the quantities and reasons, and a detail handed to
    ''' the current employee (FJSR) becomes the selected task. EntryStep.LoadData calls this for the
    ''' last row after each load.
    ''' </summary>
    Friend Sub vsContent_ClickEvent(sender As Object, e As AxFPUSpreadADO._DSpreadEvents_ClickEvent) Handles vsContent.ClickEvent, vsContent2.ClickEvent, vsContent3.ClickEvent
        Dim vs As AxFPUSpreadADO.AxfpSpread = DirectCast(sender, AxFPUSpreadADO.AxfpSpread)
        Dim state As EGxState = GetState_vsContent(vs)
        If state = EGxState.None Then Return
        _current_panel_index = state

        ' A header click leaves the panel as it is; a click below the data clears it.
        If e.Row <= 0 Then Return
        If e.Row > vs.DataRowCnt Then
            ClearGridUpdatePanel(state)
            Return
        End If

        Dim oDict As BFO.Dictionary
        Select Case state
            Case EGxState.Start
                oDict = stepStart.SetUpdatePanel_StartPause(vs, e.Row, Nothing, Nothing, txt_FGXCode, lbl_FGXName, txt_FJTNumber, txt_FMinuteYC, txt_FNote,
                                                            txt_FSubGroup1, txt_FSeqNo, txt_FEntryText31, lbl_FQtyDD, txt_FQtyJH, txt_FJJR, dtp_FEntryDate1, Nothing, Nothing)
            Case EGxState.Pause
                oDict = stepPause.SetUpdatePanel_StartPause(vs, e.Row, txt_ZTYY, Nothing, txt_FGXCode2, lbl_FGXName2, txt_FJTNumber2, txt_FMinuteYC2, txt_FNote2,
                                                            txt_FSubGroup2, txt_FSeqNo2, txt_FEntryText32, lbl_FQtyDD2, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case Else
                oDict = stepEnd.SetUpdatePanel_StartPause(vs, e.Row, Nothing, txt_FQtyLP3, txt_FGXCode3, lbl_FGXName3, txt_FJTNumber3, txt_FMinuteYC3, txt_FNote3,
                                                          txt_FSubGroup3, txt_FSeqNo3, txt_FEntryText33, lbl_FQtyDD3, Nothing, Nothing, Nothing, txt_FEntryNum13, txt_FEntryText43)
        End Select

        Dim oDictMx As BFO.Dictionary = Nothing
        Dim FIDWG As Integer = oDict.Int("FIDWG")
        If FIDWG > 0 Then
            Dim dtMx As DataTable = ReadTable("select * from ICMakeFlowEntryMX where FID=@p0", FIDWG)
            If dtMx.Rows.Count > 0 Then
                oDictMx = New BFO.Dictionary
                For Each col As DataColumn In dtMx.Columns
                    Dim v As Object = dtMx.Rows(0)(col)
                    oDictMx.Item(col.ColumnName) = If(TypeOf v Is DBNull, Nothing, v)
                Next
            End If
        End If

        If state = EGxState.Complete Then
            ' A confirmed completion shows its detail; an unconfirmed one its own row.
            Dim src As BFO.Dictionary = If(oDictMx, oDict)
            txt_FQtyBLP3.Text = src.Dbl("FQtyBLP")
            txt_FBLYY3.Text = src.Txt("FBLYY")
            txt_FQtyBLPTZ3.Text = src.Dbl("FQtyBLPTZ")
            txt_FBLYYTZ3.Text = src.Txt("FBLYYTZ")
            txt_FJSR3.Text = src.Txt("FJSR")

            If oDictMx IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentEmp.FEmpName) AndAlso
                String.Equals(oDictMx.Txt("FJSR"), currentEmp.FEmpName) Then
                currentEntryMx = New MakeFlowEntryMX With {.FID = FIDWG, .FJSR = oDictMx.Txt("FJSR")}
                Label_Js_task.Text = String.Format("任务:{0} {1}", oDict.Txt("FBillNo"), oDict.Txt("FGXName"))
                Label_Js_task.Visible = True
            End If
        End If

        ' The panel now holds a row, so the next empty load may clear it.
        canClearUpdate = True

        If g_TOPExFunc_SubFunc IsNot Nothing Then
            g_TOPExFunc_SubFunc.vsContent_Clicked_After(vs, e, state, oDict, oDictMx)
        End If
    End Sub

    ''' <summary>
    ''' Blanks the edit panel of a step, when it holds a row (canClearUpdate); afterwards it holds
    ''' none until a row is clicked again.
    ''' </summary>
    Private Sub ClearGridUpdatePanel(state As EGxState)
        If Not canClearUpdate Then Return

        Dim boxes As Control()
        Select Case state
            Case EGxState.Start
                boxes = {txt_FGXCode, lbl_FGXName, txt_FJTNumber, txt_FMinuteYC, txt_FNote, txt_FSubGroup1, txt_FSeqNo, txt_FEntryText31, lbl_FQtyDD,
                         txt_FQtyJH, txt_FJJR}
            Case EGxState.Pause
                boxes = {txt_ZTYY, txt_FGXCode2, lbl_FGXName2, txt_FJTNumber2, txt_FMinuteYC2, txt_FNote2, txt_FSubGroup2, txt_FSeqNo2, txt_FEntryText32,
                         lbl_FQtyDD2}
            Case EGxState.Complete
                boxes = {txt_FGXCode3, lbl_FGXName3, txt_FJTNumber3, txt_FMinuteYC3, txt_FNote3, txt_FSubGroup3, txt_FSeqNo3, txt_FEntryText33, lbl_FQtyDD3,
                         txt_FQtyLP3, txt_FQtyBLP3, txt_FBLYY3, txt_FQtyBLPTZ3, txt_FBLYYTZ3, txt_FJSR3, txt_FEntryNum13, txt_FEntryText43}
            Case Else
                Return
        End Select
        For Each box As Control In boxes
            box.Text = String.Empty
        Next
        canClearUpdate = False
    End Sub

    ''' <summary>
    ''' Drops the task picked from the task list, after the scan that worked on it.
    ''' </summary>
    Private Sub ClearJsTask()
        currentEntryMx = New MakeFlowEntryMX
        Label_Js_task.Text = "任务"
        Label_Js_task.Visible = False
    End Sub

    ''' <summary>
    ''' The current grid (the start grid before any grid was clicked) to an Excel file.
    ''' </summary>
    Private Sub ExportData()
        Dim vs As AxFPUSpreadADO.AxfpSpread = If(GetCurrent_vsContent(), vsContent)
        JYExcExpImp.ExcelUtil.Export(vs, Me.Text, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' An Excel file into the current grid (the start grid before any grid was clicked).
    ''' </summary>
    Private Sub ImportData()
        Dim vs As AxFPUSpreadADO.AxfpSpread = If(GetCurrent_vsContent(), vsContent)
        JYExcExpImp.ExcelUtil.Import(vs, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A new step in cmb_gx: its name goes to the start panel; the step before it in the list is
    ''' its previous step and the chosen step is the "next" one of those previous steps (a hook
    ''' may change the previous list, App_PRINETO reads it from the next step's item); the pair is
    ''' kept for the complete grid (m_T_Gx), which filters by the step and reloads.
    ''' </summary>
    Private Sub cmbgxChanged()
        Dim gx As New T_Gx
        Dim cur As BFO.Item(Of String) = TryCast(cmb_gx.SelectedItem, BFO.Item(Of String))
        If cur IsNot Nothing Then
            Dim prev As BFO.Item(Of String) = Tbl.T_ICItem.GetPrevGXCodeName(cmb_gx, cur.Value)
            If prev IsNot Nothing Then gx.prevList.Add(prev)
            gx.nextGx = cur
            lbl_FGXName.Text = cur.Label
        Else
            lbl_FGXName.Text = String.Empty
        End If

        If g_TOPExFunc_SubFunc IsNot Nothing Then
            g_TOPExFunc_SubFunc.ComboBoxChanged_After(cmb_gx, gx)
        End If
        m_T_Gx = gx

        RefreshData(EGxState.Complete)
    End Sub

    ''' <summary>
    ''' Pauses every running step: each open start (FAction 1, last row, no completion) of the
    ''' date window, for all employees, gets a pause row as a scan on the pause step would save
    ''' it. A row that fails the state check is reported by toast and left running. Returns the
    ''' number of steps paused.
    ''' </summary>
    Friend Function SetBatchPause_All() As Integer
        CheckSteps()
        Dim ignoreLoad As Boolean
        Dim rs As ADODB.Recordset = stepPause.GetRecordset_FAction(EGxState.Start, False, True, ignoreLoad)
        Dim now As Date = BFO.DBUtil.GetDBDateTime(MyEnv.oConn)
        Dim cnt As Integer = 0
        Dim flowBills As New List(Of String)
        Do While Not rs.EOF
            Dim timeItem As New Tbl.T_GxTime(rs.Txt("FJTNumber"), rs.Txt("FBillNo"), rs.Txt("FEmpCode"), rs.Txt("FGXCode"), rs.Txt("FSubGroup"), rs.Txt("FSeqNo"))
            timeItem.FEntryText3 = rs.Txt("FEntryText3")
            timeItem.FQtyJH = rs.Dbl("FQtyJH")
            timeItem.FAction = EGxState.Pause
            timeItem.FPauseYY = "下班自动暂停"
            Dim FGXName As String = rs.Txt("FGXName")
            If String.IsNullOrEmpty(FGXName) Then FGXName = timeItem.FGXCode

            Dim FID_Uncompleted As Integer = -1
            If stepPause._CheckPrevUncompleted(timeItem.FBillNo, timeItem, FGXName, timeItem.FJTNumber, FID_Uncompleted, 0, True) Then
                Dim emp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
                Dim lastRow As Integer
                stepPause._SaveOne(stepPause.vsContent, Nothing, 0, timeItem.FBillNo, timeItem, emp, FGXName, timeItem.FEntryText3, timeItem.FBillNo,
                                   timeItem.FQtyJH, now, lastRow, Nothing)
                cnt += 1
                If Not flowBills.Contains(timeItem.FBillNo) Then flowBills.Add(timeItem.FBillNo)
            End If
            rs.MoveNext()
        Loop
        BFO.DBUtil.DisposeRecordset(rs)

        ' The plan lines show the new progress of each flow card touched.
        For Each FBillNo As String In flowBills
            Dim FInterID As Integer = BFO.InputUtil.ToInt(MyEnv.oConn.ExecuteScalar("select FInterID from icmakeflow where FBillNo=@p0", FBillNo))
            If FInterID > 0 Then JYPublicBase.TOPERP.modNewBillFunc.UpdateMrpGXProcess(MyEnv, FInterID)
        Next

        If cnt > 0 AndAlso Not FromAutoPause Then RefreshData(EGxState.None)
        Return cnt
    End Function

    ''' <summary>
    ''' The next number of a running counter per class type, item and field (T_CommonNextID), e.g.
    ''' the box number FHeNo of an item's lot rows. A new counter continues after the highest
    ''' number the item already has in that field of that table.
    ''' </summary>
    Private Function GetNextFHeNo(FClassTypeID As Integer, Field As String, Table As String, FItemID As Integer) As String
        Dim seed As New BFO.Tbl.T_CommonNextID.BuildNextID(
            Function(newMinor As Boolean) As Integer
                Dim maxNo As Integer = 0
                Dim dt As DataTable = ReadTable(String.Format("select {0} from {1} where FItemID=@p0", Field, Table), FItemID)
                For Each row As DataRow In dt.Rows
                    Dim n As Integer
                    If Integer.TryParse(DBModule.TxtD(row, 0).Trim(), n) AndAlso n > maxNo Then maxNo = n
                Next
                Return maxNo + 1
            End Function)
        Dim counter As New BFO.Tbl.T_CommonNextID(FClassTypeID, CStr(FItemID), Field)
        Return CStr(counter.GetNextID(MyEnv.oConn, seed))
    End Function

End Class
