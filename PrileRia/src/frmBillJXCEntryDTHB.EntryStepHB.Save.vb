Imports BFO

Partial Friend Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form's serial port to the relay board. Mono's SerialPort does not implement
    ''' ReceivedBytesThreshold (its setter throws NotImplementedException), so the value the form
    ''' sets and reads back is kept here, and handed on to the port where the runtime has it.
    ''' </summary>
    Friend Class RelaySerialPort
        Inherits IO.Ports.SerialPort

        Private _threshold As Integer = 1

        Public Shadows Property ReceivedBytesThreshold As Integer
            Get
                Return _threshold
            End Get
            Set(value As Integer)
                Try
                    MyBase.ReceivedBytesThreshold = value
                Catch ex As NotImplementedException
                End Try
                _threshold = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The next-process holder of the DTZT form, under the name EntryStepHB uses for it.
    ''' </summary>
    Friend Class T_Gx
        Inherits frmBillJXCEntryDTZT.T_Gx
    End Class

    ''' <summary>
    ''' The saving steps of EntryStepHB. They follow frmBillJXCEntryDTZT.EntryStep (files EntryStep.Scan and EntryStep.Save)
    ''' without the customer hooks, the custom panel settings and the grid-row updates: the HB
    ''' callers reload their grid after each save. They work on T_GxTimeHB, whose rows also carry
    ''' the serial number FXLH ('' for a worker-code scan).
    ''' </summary>
    Partial Friend Class EntryStepHB

        Private Const C_FSubGroup_Title As String = "子分组"

        ''' <summary>
        ''' Books one serial number (the text after the "@" of a label) for the process chosen in
        ''' the form, under the signed-in team leader: Start writes a T_GxTime row with FXLH,
        ''' Complete writes the closing row and the ICMakeFlowEntryMX detail with the serial and the
        ''' good or defective quantity of timeItem.ToMX, which also refreshes the card entry.
        ''' A serial already booked for the process is refused on Start.
        ''' </summary>
        Public Function ScanXLHSaveOne(ByVal FAction As EGxState, ByVal FXLH As String, ByVal IsBatchAuto As Boolean,
                                       ByVal timeItem As T_GxTimeHB) As Boolean
            Me.FAction = FAction
            If timeItem Is Nothing Then timeItem = New T_GxTimeHB
            FXLH = Trim(Replace(If(FXLH, ""), Environment.NewLine, ""))
            If FXLH = "" Then
                PlayWavSound(PlayWavTag.撤销)
                Toast.ShowError("序列号不能为空", 1500, True)
                Return False
            End If

            Dim FEmpCode As String = parent.currentEmp.FEmpCode
            If String.IsNullOrEmpty(FEmpCode) Then
                PlayWavSound(PlayWavTag.撤销)
                Toast.ShowError(parent.txtEmpCode, "请先输入职员代码.", 1500, True)
                Return False
            End If
            If parent.txt_BillNoToGX.Tag Is Nothing OrElse CStr(parent.txt_BillNoToGX.Tag) = "" Then
                PlayWavSound(PlayWavTag.撤销)
                Toast.ShowError(parent.txt_BillNoToGX, "请先输入全程订单号", 1500, True)
                Return False
            End If
            timeItem.FBillNo = CStr(parent.txt_BillNoToGX.Tag)
            timeItem.FEmpCode = FEmpCode
            timeItem.FXLH = FXLH
            If timeItem.FGXCode Is Nothing AndAlso parent.cmb_gx.SelectedIndex >= 0 Then
                timeItem.FGXCode = DirectCast(parent.cmb_gx.SelectedItem, Item(Of String)).Value
            End If
            If String.IsNullOrEmpty(timeItem.FGXCode) Then
                PlayWavSound(PlayWavTag.撤销)
                Toast.ShowError(parent.cmb_gx, "请选择一个工序", 1500, True)
                Return False
            End If

            Dim icmakeflow As New Tbl.ICMakeFlow(timeItem.FBillNo, MyEnv.oConn)
            Dim entry As Tbl.ICMakeFlowEntry = Nothing
            If icmakeflow.FInterID > 0 Then
                entry = Tbl.ICMakeFlowEntry.Get_FEntryID_GX_FQtyJH_FQtyLP(icmakeflow.FInterID, timeItem.FGXCode)
            End If
            If entry Is Nothing Then
                ShowScanError(String.Format("当前流程单 {0} 无 {1} 工序", timeItem.FBillNo, timeItem.FGXCode), IsBatchAuto)
                Return False
            End If

            If FAction = EGxState.Start Then
                Dim nBooked = MyEnv.oConn.ExecuteScalar("select count(1) from ICMakeFlowEntryMX where FInterID=@p0 and FItemIDNumber=@p1 and FXLH=@p2",
                                                        icmakeflow.FInterID, timeItem.FGXCode, FXLH)
                If nBooked IsNot Nothing AndAlso CInt(nBooked) > 0 Then
                    ShowScanError(String.Format("序列号 {0} 在工序 {1} 已经扫描过", FXLH, entry.Gx.FGXName), IsBatchAuto)
                    Return False
                End If
            End If

            Dim FID_Uncompleted As Integer = -1
            If Not _CheckPrevUncompleted(FXLH, timeItem, entry.Gx.FGXName, timeItem.FJTNumber, FID_Uncompleted, 0, IsBatchAuto) Then
                Return False
            End If

            Dim dtNow As DateTime = DBUtil.GetDBDateTime(MyEnv.oConn)
            Dim oEmp As New Tbl.T_Emp(0, FEmpCode, True)
            If timeItem.FJTNumber Is Nothing Then
                timeItem.FJTNumber = oEmp.FJTNumber
            End If
            timeItem.FJTNumber = Check_Emp_Next_FJTNumber(FEmpCode, timeItem.FJTNumber, FAction)

            _SaveOne(vsContent, Nothing, 0, Nothing, timeItem, oEmp, entry.Gx.FGXName, timeItem.FEntryText3, timeItem.FBillNo, CDbl(timeItem.FQtyJH), dtNow)

            If FAction = EGxState.Complete Then
                ' The detail row is the booking of a serial (the serial grids and the remaining
                ' quantity read it), so it is written whatever FGxTimeCompletedConfirm says.
                Dim mx As Tbl.ICMakeFlowEntryMX = ConfirmCompleted(entry, timeItem, timeItem.FJTNumber, timeItem.FEntryText3, dtNow, -1)
                If mx Is Nothing Then
                    ShowScanError(String.Format("序列号 {0} 完工明细保存失败", FXLH), IsBatchAuto)
                    Return False
                End If
                PlayWavSound(PlayWavTag.红包)
            Else
                If FAction = EGxState.Start Then
                    parent.ReStartTimer_OfficeWork(True)
                End If
                PlayWavSound(PlayWavTag.铃)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Error sound, then the message: a toast in batch runs, a dialog otherwise.
        ''' </summary>
        Private Sub ShowScanError(msg As String, IsBatchAuto As Boolean)
            PlayWavSound(PlayWavTag.撤销)
            If IsBatchAuto Then
                Toast.ShowError(msg, 5000, True)
            Else
                FrmRlt.ShowDialog(msg, False, MessageBoxIcon.None)
            End If
        End Sub

        ''' <summary>
        ''' "机台J1", plus the sub-group and sequence when scans are kept per sub-group.
        ''' </summary>
        Private Shared Function GetStrInfo(FJTNumber As String, FSubGroup As String, FSeqNo As String) As String
            Dim strInfo As String = "机台" & FJTNumber
            If T_GxTimeHB.IsMulti_By_FSubGroup_FSeqNo Then
                If Not String.IsNullOrEmpty(FSubGroup) Then strInfo &= " " & C_FSubGroup_Title & FSubGroup
                If Not String.IsNullOrEmpty(FSeqNo) Then strInfo &= " 序号" & FSeqNo
            End If
            Return strInfo
        End Function

        ''' <summary>
        ''' True only when currentFID is the employee's last open row for this bill, process and
        ''' (in sub-group mode) machine, sub-group and sequence; otherwise the problem is shown and
        ''' False returned. Used before a row is cancelled.
        ''' </summary>
        Friend Function _CheckUnallowUpdate(FGXCode As String, FJTNumber As String, FBillNo As String, FEmpCode As String, FSubGroup As String,
                                            FSeqNo As String, FGXName As String, currentFID As Integer,
                                            Optional IsBatchAuto As Boolean = False) As Boolean
            If T_GxTimeHB.IsLastRow(FGXCode, FJTNumber, FBillNo, FEmpCode, FSubGroup, FSeqNo, currentFID) Then
                Return True
            End If
            If String.IsNullOrEmpty(FGXName) Then FGXName = FGXCode
            ShowScanError(String.Format("工序流程{0} 工序{1} {2} 职员{3} 不是当前职员最后一条.", FBillNo, FGXName,
                                        GetStrInfo(FJTNumber, FSubGroup, FSeqNo), FEmpCode), IsBatchAuto)
            Return False
        End Function

        ''' <summary>
        ''' Checks the step against the last open row of the same bill, employee, process and
        ''' serial: Start when nothing is open or it is paused; Pause or Complete only when it is
        ''' started. The open row's machine replaces FJTNumber and its FID is returned in FID.
        ''' </summary>
        Friend Function _CheckPrevUncompleted(where As String, timeItem As T_GxTimeHB, FGXName As String,
                                              ByRef FJTNumber As String, ByRef FID As Integer, FIDCur As Integer,
                                              IsBatchAuto As Boolean) As Boolean
            Dim hasUncompleted As Boolean = False
            Dim FAction_Uncompleted As Integer = -1

            Dim prevLast As T_GxTimeHB
            If FIDCur > 0 Then
                prevLast = timeItem.GetPrevLast_Uncompleted(FIDCur)
            Else
                prevLast = timeItem.GetLast_Uncompleted()
            End If
            If prevLast IsNot Nothing Then
                hasUncompleted = True
                FID = prevLast.FID
                FAction_Uncompleted = prevLast.FAction
                If prevLast.FJTNumber IsNot Nothing AndAlso
                    Not prevLast.FJTNumber.Equals(FJTNumber, StringComparison.CurrentCultureIgnoreCase) Then
                    FJTNumber = prevLast.FJTNumber
                End If
            End If

            Dim strInfo As String = GetStrInfo(FJTNumber, timeItem.FSubGroup, timeItem.FSeqNo)
            If Not String.IsNullOrEmpty(timeItem.FXLH) Then strInfo &= " 序列号" & timeItem.FXLH
            Dim msg As String = Nothing
            Select Case FAction
                Case EGxState.Start
                    If Not hasUncompleted OrElse FAction_Uncompleted = EGxState.Pause Then
                        Return True
                    ElseIf FAction_Uncompleted = EGxState.Start Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经启动.", timeItem.FBillNo, FGXName, strInfo)
                    Else
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工，需要检查数据.", timeItem.FBillNo, FGXName, strInfo)
                    End If
                Case EGxState.Pause
                    If FAction_Uncompleted = EGxState.Start Then
                        Return True
                    ElseIf FAction_Uncompleted = EGxState.Pause Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经暂停.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf Not hasUncompleted Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 未启动或已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    Else
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工，需要检查数据.", timeItem.FBillNo, FGXName, strInfo)
                    End If
                Case EGxState.Complete
                    If FAction_Uncompleted = EGxState.Start Then
                        Return True
                    ElseIf FAction_Uncompleted = EGxState.Pause Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 是暂停状态，不能完工.", timeItem.FBillNo, FGXName, strInfo)
                    ElseIf Not hasUncompleted Then
                        msg = String.Format("工序流程{0} 工序{1} {2} 未启动或已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    Else
                        msg = String.Format("工序流程{0} 工序{1} {2} 已经完工.", timeItem.FBillNo, FGXName, strInfo)
                    End If
                Case Else
                    msg = "请选择启动、暂停或完工"
            End Select
            If Not T_GxTimeHB.IsMulti_By_FSubGroup_FSeqNo Then
                msg &= vbCrLf & vbCrLf & "注：机台不参与状态判断"
            End If
            ShowScanError(msg, IsBatchAuto)
            Return False
        End Function

        ''' <summary>
        ''' Fills the process, machine, sub-group, sequence and FEntryText3 of a scan that lacks
        ''' them. On Pause or Complete with exactly one open row of another state on the bill, that
        ''' row's values are taken. Otherwise the process comes from parentGXCode (the form's
        ''' choice), from the only candidate (open rows, and on Start the employee's own process
        ''' codes), or from a picker over the candidates; missing keys are then taken from the one
        ''' open row of that process, and the machine defaults to the employee's.
        ''' </summary>
        Private Sub Load_Or_Select_FGXCode_FJTNumber_FSubGroup_FEntryText3_By_FEmpCode(FBillNo As String, FEmpCode As String,
                                                                                       ByRef FGXCode As String,
                                                                                       ByRef parentGXCode As String, ByRef FJTNumber As String,
                                                                                       ByRef FSubGroup As String, ByRef FSeqNo As String,
                                                                                       ByRef FEntryText3 As String)
            Dim dtOpen As DataTable = T_GxTimeHB.GetUnCompletedTable_FID_FAction_FGXCode_FJTNumber_FSubGroup_FEntryText3(
                FJTNumber, FBillNo, FEmpCode, FSubGroup, FSeqNo, parentGXCode)
            If dtOpen.Rows.Count = 1 AndAlso FAction <> EGxState.Start Then
                Dim R As DataRow = dtOpen.Rows(0)
                If IntD(R, "FAction") <> FAction Then
                    FGXCode = TxtD(R, "FGXCode")
                    FJTNumber = TxtD(R, "FJTNumber")
                    FSubGroup = TxtD(R, "FSubGroup")
                    FSeqNo = TxtD(R, "FSeqNo")
                    FEntryText3 = TxtD(R, "FEntryText3")
                    Return
                End If
            End If

            Dim candidates As New List(Of String)
            For Each R As DataRow In dtOpen.Rows
                Dim code As String = TxtD(R, "FGXCode")
                If Not String.IsNullOrEmpty(code) AndAlso Not candidates.Contains(code) Then candidates.Add(code)
            Next
            Dim oEmp As New Tbl.T_Emp(0, FEmpCode, False)
            If oEmp.LoadOne() Then
                If FAction = EGxState.Start AndAlso Not String.IsNullOrEmpty(oEmp.FGXCode) Then
                    For Each code As String In oEmp.FGXCode.Split(","c)
                        code = code.Trim()
                        If code <> "" AndAlso Not candidates.Contains(code) Then candidates.Add(code)
                    Next
                End If
                If FJTNumber Is Nothing Then FJTNumber = oEmp.FJTNumber
            End If

            If String.IsNullOrEmpty(FGXCode) Then
                If Not String.IsNullOrEmpty(parentGXCode) Then
                    FGXCode = parentGXCode
                ElseIf candidates.Count = 1 Then
                    FGXCode = candidates(0)
                ElseIf candidates.Count > 1 Then
                    FGXCode = SelectGXCode(candidates)
                End If
            End If
            If String.IsNullOrEmpty(FGXCode) Then Return

            ' The keys still missing come from the one open row of the chosen process.
            Dim match As DataRow = Nothing
            Dim nMatch As Integer = 0
            For Each R As DataRow In dtOpen.Rows
                If String.Equals(TxtD(R, "FGXCode"), FGXCode, StringComparison.OrdinalIgnoreCase) Then
                    match = R
                    nMatch += 1
                End If
            Next
            If nMatch = 1 AndAlso FAction <> EGxState.Start Then
                If String.IsNullOrEmpty(FJTNumber) Then FJTNumber = TxtD(match, "FJTNumber")
                If String.IsNullOrEmpty(FSubGroup) Then FSubGroup = TxtD(match, "FSubGroup")
                If String.IsNullOrEmpty(FSeqNo) Then FSeqNo = TxtD(match, "FSeqNo")
                If String.IsNullOrEmpty(FEntryText3) Then FEntryText3 = TxtD(match, "FEntryText3")
            End If
        End Sub

        ''' <summary>
        ''' The process picker over the given process codes; Nothing when cancelled.
        ''' </summary>
        Private Function SelectGXCode(codes As List(Of String)) As String
            Dim VectAll As New Vector
            For Each code As String In codes
                Dim dict1 As New Dictionary
                dict1("FNumber") = code
                dict1("FName") = CStr(MyEnv.oConn.ExecuteScalar("select FName from t_icitem where FNumber=@p0", code))
                VectAll.Add(dict1)
            Next
            Dim RowsTitle As New List(Of BFO.Tbl.T_TblListTitle)
            RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序代码", .FRepFld = "FNumber", .FRepWid = 2})
            RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序名称", .FRepFld = "FName", .FRepWid = 2})
            Dim dict As Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTGX", "选择工序", VectAll, RowsTitle, Nothing)
            If dict Is Nothing Then Return Nothing
            Return dict.Txt("FNumber")
        End Function

        ''' <summary>
        ''' On Start, the first machine of the employee's comma list that the employee has no
        ''' started, unfinished work on ("J1,J2,J3" with J1 busy gives "J2", all busy gives "J1").
        ''' Other steps and an empty list return FJTNumber unchanged.
        ''' </summary>
        Friend Function Check_Emp_Next_FJTNumber(FEmpCode As String, FJTNumber As String, FAction As Integer) As String
            If String.IsNullOrEmpty(FJTNumber) OrElse FAction <> EGxState.Start Then
                Return FJTNumber
            End If
            Dim machines As String() = FJTNumber.Split(","c)
            Dim busy As List(Of String) = T_GxTimeHB.GetList_FJTNumber_Emp_AlreadyStart_UnCompleted(FEmpCode)
            For Each machine As String In machines
                If Not busy.Contains(machine) Then Return machine
            Next
            Return machines(0)
        End Function

        ''' <summary>
        ''' Inserts one T_GxTime row for the step, flagged as the last of its group (bill, employee,
        ''' process, serial and sub-keys), and clears that flag on the group's earlier open rows.
        ''' The product fields come from the card named by fbillnoold, or by fbillno when there is
        ''' no old one. oSpread, dict and FEntryText3 keep the DTZT call form: the row takes
        ''' timeItem.FEntryText3, and the callers reload their grid. Returns the saved values with
        ''' the new FID.
        ''' </summary>
        Friend Function _SaveOne(ByVal oSpread As AxFPUSpreadADO.AxfpSpread, ByVal dict As Dictionary, ByVal fqtyLP As Integer, ByVal fbillnoold As String,
                                 ByVal timeItem As T_GxTimeHB, ByVal emp As Tbl.T_Emp, ByVal FGXName As String, ByVal FEntryText3 As String,
                                 ByVal fbillno As String, ByVal FQtyJH As Double, ByVal now As DateTime) As Dictionary
            Dim dictDB As New Dictionary
            Dim billOfItem As String = If(String.IsNullOrEmpty(fbillnoold), fbillno, fbillnoold)
            Dim dtItem As DataTable = GetDBConn().ExecuteTable("select u1.FName,u1.FModel,u1.FItemID from ICMakeFlow v1 inner join t_icitem u1 on v1.FItemID=u1.FItemID where v1.FBillNo=@p0",
                                                               True, New Object() {If(billOfItem, "")})
            If dtItem.Rows.Count > 0 Then
                dictDB("FName") = TxtD(dtItem.Rows(0), 0)
                dictDB("FModel") = TxtD(dtItem.Rows(0), 1)
                dictDB("FItemID") = IntD(dtItem.Rows(0), 2)
            End If

            dictDB("FBillNo") = fbillno
            dictDB("fqtyLP") = fqtyLP
            dictDB("JZFQTY") = fqtyLP
            dictDB("FEntryText3") = timeItem.FEntryText3
            dictDB("FAction") = CInt(FAction)
            dictDB("FActionTime") = now
            dictDB("fbillnoold") = fbillnoold
            dictDB("FEmpCode") = timeItem.FEmpCode
            dictDB("FGXCode") = timeItem.FGXCode
            dictDB("FJTNumber") = timeItem.FJTNumber
            dictDB("FXLH") = If(timeItem.FXLH, "")
            dictDB("FIDWG") = 0
            dictDB("FIsLast") = 1
            dictDB("FFPType") = 0
            dictDB("FSubGroup") = timeItem.FSubGroup
            dictDB("FSeqNo") = timeItem.FSeqNo
            dictDB("FQtyJH") = FQtyJH
            dictDB("FPauseyy") = timeItem.FPauseYY

            Dim sql As String = New DBUtil.InsertBuilder("t_gxtime", dictDB).AllToSQL
            Dim ams As New DBUtil.AutoIncrement("t_gxtime", Nothing, DBUtil.EIncrementType.Local) With {.FMKey = "FID"}
            DBUtil.ExecuteInsert(GetDBConn(), sql, ams)
            Dim newFID As Integer = ams.LastInsertInt
            dictDB("FID") = newFID
            timeItem.FID = newFID

            Dim dictLast As New Dictionary
            dictLast("FIsLast") = 0
            Dim whereClause As String = T_GxTimeHB.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(timeItem.FJTNumber, timeItem.FBillNo, timeItem.FEmpCode,
                                                                                                  timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo,
                                                                                                  0, newFID, timeItem.FXLH)
            sql = New DBUtil.UpdateBuilder("t_gxtime", dictLast).SetAllWhere.AndM(whereClause & " and FIsLast<> 0").ToSQL
            GetDBConn().ExecuteNonQuery(sql)

            dictDB("FEmpName") = If(emp IsNot Nothing, emp.FEmpName, Nothing)
            dictDB("FGXName") = FGXName
            Return dictDB
        End Function

        ''' <summary>
        ''' Confirms the completion just saved: writes the ICMakeFlowEntryMX detail (process,
        ''' hours, machine, employee name, quantities, serial, dates; the quantities and defect
        ''' reasons of timeItem.ToMX when given) and links the group's open T_GxTime rows to it
        ''' through FIDWG. FID_repair > 0 links only that row. Nothing when the detail is not saved.
        ''' </summary>
        Friend Function ConfirmCompleted(ByVal flowEntry As Tbl.ICMakeFlowEntry, ByVal timeItem As T_GxTimeHB, ByVal FJTNumber As String,
                                         ByVal FEntryText3 As String, ByVal now As DateTime,
                                         Optional ByVal FID_repair As Integer = -1) As Tbl.ICMakeFlowEntryMX
            ' The planned quantity of the open start, else what remains of the card's process;
            ' quantities entered for the completion win over both.
            Dim qty As Double
            Dim tcurGx As T_GxTimeHB = timeItem.GetCurrentStartItem()
            If tcurGx Is Nothing OrElse tcurGx.FQtyJH = 0 Then
                qty = Math.Max(flowEntry.FQtyJH - flowEntry.FQtyLP, 0)
            Else
                qty = tcurGx.FQtyJH
            End If
            If timeItem.ToMX IsNot Nothing Then qty = timeItem.ToMX.FQtyLP

            Dim ghour As T_GxTimeHB.GxHour = timeItem.CountGxHour(Nothing)
            Dim emp As New Tbl.T_Emp(0, timeItem.FEmpCode, True)
            Dim dict As New Dictionary
            dict("FItemIDNumber") = timeItem.FGXCode
            dict("FItemIDName") = flowEntry.Gx.FGXName
            dict("FHourSJ") = ghour.FHourSJ
            dict("FHourYC") = ghour.FHourYC
            dict("FEntryText1") = FJTNumber
            dict("FEntryText2") = emp.FEmpName
            dict("FQtyLP") = qty
            If Val(MyEnv.oDictSysICProp("FGXPriceFromItem")) = 1 Then
                dict("FPlanPrice") = Val(MyEnv.oConn.ExecuteScalar("select FPlanPrice from t_icitem where FNumber=@p0", timeItem.FGXCode))
                dict("FPlanAmount") = qty * Val(dict("FPlanPrice"))
            End If
            dict("FSubGroup") = timeItem.FSubGroup
            dict("FSeqNo") = timeItem.FSeqNo
            dict("FEntryText3") = FEntryText3
            If Not String.IsNullOrEmpty(timeItem.FXLH) Then
                dict("FXLH") = timeItem.FXLH
            End If

            Dim strWhere As String = T_GxTimeHB.GetWhere_By_FBillNo_FEmpCode_FGXCode_FSubGroup(timeItem.FJTNumber, timeItem.FBillNo, timeItem.FEmpCode,
                                                                                               timeItem.FGXCode, timeItem.FSubGroup, timeItem.FSeqNo,
                                                                                               0, 0, timeItem.FXLH)
            If FID_repair > 0 Then
                strWhere = String.Format("FID={0}", FID_repair)
            End If
            ' The earliest start of the group; the completion time when there is none.
            Dim FDateJS As Object = DBUtil.GetFieldValue(GetDBConn(), String.Format("select top 1 FActionTime from t_gxtime where {0} and FAction = {1} order by FActionTime asc", strWhere, CInt(EGxState.Start)))
            If FDateJS Is Nothing OrElse TypeOf FDateJS Is DBNull OrElse CStr(FDateJS) = "" Then
                FDateJS = now
            End If
            dict("FDateJS") = FDateJS
            dict("FDateST") = FDateJS
            dict("FDateED") = now
            dict("FDateSC") = now
            If timeItem.ToMX IsNot Nothing Then
                dict("FQtyBLP") = timeItem.ToMX.FQtyBLP
                dict("FBLYY") = timeItem.ToMX.FBLYY
                dict("FJSR") = timeItem.ToMX.FJSR
                dict("FQtyBLPTZ") = timeItem.ToMX.FQtyBLPTZ
                If Not String.IsNullOrEmpty(timeItem.ToMX.FJSR) Then
                    dict("FDateJS") = timeItem.ToMX.FDateJS
                End If
            End If

            Dim item As Tbl.ICMakeFlowEntryMX = Tbl.ICMakeFlowEntryMX.InsertOne_To(flowEntry, dict, timeItem.FGXCode, now)
            If item Is Nothing Then Return Nothing
            item.FQtyLP = qty

            Dim dictUpd As New Dictionary
            dictUpd("FIDWG") = item.FID
            dictUpd("FQtyLP") = qty
            Dim sqlUpd As String = New DBUtil.UpdateBuilder("t_gxtime", dictUpd).SetAllWhere.AndM(strWhere).ToSQL
            GetDBConn().ExecuteNonQuery(sqlUpd)
            timeItem.FIDWG = item.FID
            Return item
        End Function
    End Class
End Class
