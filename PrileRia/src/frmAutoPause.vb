' Keeps a hidden bill-entry form in step with the work-time schedule, checking every second once
' loaded. Each tick compares the status from the previous tick (_workStatus) with the current one;
' the move from office time into closing time while work is ongoing triggers a one-time batch
' pause of unfinished processes. The entry form is created lazily by CheckBillFrm on the first
' tick, and RefreshCount and the batch pause depend on it existing. The on-screen count is
' refreshed about once a minute, and only during office time.
Imports BFO

Public Class FrmAutoPause
    Private _workStatus As ETimeStatus
    Private frm As frmBillJXCEntryDTZT

    Private Sub FrmAutoPause_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DBUtil.CheckClientDateTime(GetDBConn(), 180000)
        Me.Timer1.Interval = 1000
        Me.Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim m As ETimeMode = ETimeMode.Unknown
        Dim now As Date = Date.Now
        Dim ts As TimeSpan = TimeSpan.Zero
        Dim nextTime As Date
        Dim IsWorking As Boolean
        Dim status = modWorkTime.GetWorkTimeStatus(m, now, ts, nextTime, IsWorking)

        Dim doBatchPause As Boolean
        ' The previous status is checked first, so the pause fires only on the one tick where the
        ' change is seen. From then on _workStatus already holds the new status.
        Select Case _workStatus
            Case ETimeStatus.OfficeTime
                Select Case status
                    Case ETimeStatus.OfficeTime
                        GoTo JmpCheck
                    Case ETimeStatus.ClosingTime
                        If Not IsWorking Then
                            GoTo JmpCheck
                        End If
                        If modWorkTime.IsWorkEnd_IgnoreAutoPause(now) Then
                            GoTo JmpCheck
                        End If
                        doBatchPause = True
                        ts = TimeSpan.Zero
                    Case ETimeStatus.OverTime
                        ts = TimeSpan.Zero
                End Select
            Case Else
        End Select
JmpCheck:
        lbl_nextTime.Text = DateUtil.ToStyleStr(nextTime, "HH:mm")
        lbl_endSpan.Text = DateUtil.ToTimeStr(ts)
        _workStatus = status

        GroupBox_mode.Text = GetWorkTimeStatusStr(m, _workStatus)

        CheckBillFrm()

        ' This is the seconds part of the remaining span, so the count refreshes on whole minutes.
        ' For example, 150 s gives 30 and no refresh, while 120 s gives 0. CInt rounds, so 59.6 s
        ' becomes 60, hence the second test. A zeroed ts always refreshes.
        Dim ss As Integer = CInt(ts.TotalSeconds Mod 60)
        '1min刷新
        If ss = 0 Or ss = 60 Then
            If _workStatus = ETimeStatus.OfficeTime Then
                lbl_count.Text = RefreshCount(DateAndTime.Now)
            Else
                lbl_count.Text = "0"
            End If
        End If

        If IsWorking And doBatchPause Then
            Toast.ShowWarning(Me, "下班时间到了，将批量暂停未完工的工序。", 4000, True)
            ' The returned count is discarded. The call still sets frm's date range to the past
            ' day before SetBatchPause_All runs.
            RefreshCount(now)
            Me.frm.SetBatchPause_All()
            lbl_count.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Creates the form once and reuses it on later ticks. The three steps bind the Start, Pause
    ''' and Complete states to the form's three grids.
    ''' </summary>
    Private Sub CheckBillFrm()
        If Me.frm Is Nothing Then
            Me.frm = New frmBillJXCEntryDTZT

            frm.FromAutoPause = True
            frm.m_FClassTypeID = 28501
            frm.m_oListPara = GetLocListParam(frm.m_FClassTypeID)
            frm.InitForm()

            frm.stepStart = New frmBillJXCEntryDTZT.EntryStep(frm, EGxState.Start, frm.vsContent, False)
            frm.stepPause = New frmBillJXCEntryDTZT.EntryStep(frm, EGxState.Pause, frm.vsContent2, False)
            frm.stepEnd = New frmBillJXCEntryDTZT.EntryStep(frm, EGxState.Complete, frm.vsContent3, False)
        End If
    End Sub

    ''' <summary>
    ''' Filters from one day before now up to now. Returns 0 when the recordset is empty, since
    ''' nothing is assigned in that case.
    ''' </summary>
    Private Function RefreshCount(now As Date) As Integer
        frm.FDate1.Value = DateUtil.AddDay(now, -1)
        frm.FDate2.Value = now

        Dim indb As Boolean
        Dim rs As ADODB.Recordset = frm.stepPause.GetRecordset_FAction(EGxState.Start, False, True, indb, True)
        If Not rs.EOF Then
            RefreshCount = rs.GetValue(Of Integer)(0, Nothing, 0)
        End If
        DBUtil.DisposeRecordset(rs)
    End Function
End Class
