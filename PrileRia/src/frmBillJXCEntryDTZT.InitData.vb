' Sets up the form's list screen and keeps its work-time status current. InitData restores the
' saved date range and completion filter, fills the manager list, and loads control settings. It
' then hides panels for features that are off and lets an optional extension pick a sub-handler by
' name. Last, it either selects the current user's employee or refreshes the list. Timer_pause
' re-reads database time on each tick and schedules its own next tick. When office time turns into
' closing time, it may batch-pause unfinished work.
Imports System.ComponentModel
Imports BFO
Imports BFO.Bill
Imports BFO.Common
Imports BFO.ManuFactor
Imports BFO.Ref
Imports JYPublicBase
Imports JYPublicBase.TOPERP
Imports JYPublicBase.TOPERPBLL
Imports PrileRia.Feature
Imports PrileRia.Tbl

Partial Friend Class frmBillJXCEntryDTZT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets these controls be bound to handlers through Handles clauses in the other
    ''' parts of this partial class.
    ''' </summary>
    Private WithEvents btn_BatchSubmitMX As System.Windows.Forms.Button
    Private WithEvents txt_FEntryText43 As System.Windows.Forms.TextBox
    Private WithEvents Label_FEntryText43 As System.Windows.Forms.Label
    Private WithEvents mnuReCalMxHour As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuUpdateRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents btn_print As System.Windows.Forms.Button
    Private WithEvents btn_print3 As System.Windows.Forms.Button
    Private WithEvents Panel_dateRight As System.Windows.Forms.Panel
    Private WithEvents mnuSecondDate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuNextGXShowPrevCompleted As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents rdo_allGx As System.Windows.Forms.RadioButton
    Private WithEvents Panel_AutoPause As System.Windows.Forms.Panel
    Private WithEvents Panel_timeMode As System.Windows.Forms.Panel
    Private WithEvents rdo_prevGx As System.Windows.Forms.RadioButton
    Private WithEvents rdo_nowGx As System.Windows.Forms.RadioButton
    Private WithEvents Label_FSeqNo As System.Windows.Forms.Label
    Private WithEvents Label_FSeqNo2 As System.Windows.Forms.Label
    Private WithEvents txt_FSeqNo2 As System.Windows.Forms.TextBox
    Private WithEvents Label_FSeqNo3 As System.Windows.Forms.Label
    Private WithEvents txt_FSeqNo3 As System.Windows.Forms.TextBox
    Private WithEvents txt_FJJR As System.Windows.Forms.TextBox
    Private WithEvents Label_FJJR As System.Windows.Forms.Label
    Private WithEvents txt_ZTYY As System.Windows.Forms.TextBox
    Private WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents Label25 As System.Windows.Forms.Label
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents rdo_pg As System.Windows.Forms.RadioButton
    Private WithEvents rdo_qd As System.Windows.Forms.RadioButton
    Private WithEvents txt_FBLYYTZ3 As System.Windows.Forms.TextBox
    Private WithEvents Label28 As System.Windows.Forms.Label
    Private WithEvents txt_FQtyBLPTZ3 As System.Windows.Forms.TextBox
    Private WithEvents Label29 As System.Windows.Forms.Label
    Private WithEvents Label18 As System.Windows.Forms.Label
    Private WithEvents mnuGenBill2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents btnFixList As System.Windows.Forms.Button

   ''' <summary>
   ''' Lets outside code, such as a sub-handler holding this form, overwrite the text of txt_FQtyJH
   ''' directly.
   ''' </summary>
   Public Sub UpdateTX(strValue As String)
      txt_FQtyJH.Text = strValue
   End Sub
#Region "显示附件"
   Private Sub OpenFJ(ByVal vsContent As AxFPUSpreadADO.AxfpSpread)
      vsContent.Row = vsContent.ActiveRow
      ' Finds the interior ID for the active row's bill number in icmakeflow; single quotes are
      ' doubled before the number is placed into the SQL text.
      Dim FBillid As Integer = MyEnv.oConn.ExecuteScalar(String.Format("select finterid from icmakeflow where fbillno='{0}'", Replace(vsContent.Txt(vsContent.GetColOrder("FBillno")), "'", "''")))

      ' The row's FGXCode goes along with the interior ID, so the attachments shown belong to that
      ' bill and process code.
      JYPublicBase.TOPERP.modNewBillFunc.ShowFileA(99, FBillid, "", vsContent, vsContent.Txt(vsContent.GetColOrder("FGXCode")))

   End Sub
#End Region 

   Sub InitData()
      m_Tbl = "t_gxtime"
      m_oListPara = GetLocListParam(m_FClassTypeID)
      Me.Text = m_oListPara.Txt("FRepName") & "         -          " & g_AcctName & "      -      " & MyEnv.CurrentUser.FName

      Dim iDate1 As Date
      ' The day span is a per-user setting keyed by assembly, form and control name, with 1 as the
      ' fallback; a stored 7 gives FDate1 = today minus 7 and FDate2 = today.
      Dim iIntervalDay = InputUtil.ToInt(GetSetting(My.Application.Info.AssemblyName, Me.Name, Me.FDate1.Name, 1))
      iDate1 = Date.Today
      FDate1.Value = DateUtil.AddDay(iDate1, -iIntervalDay)
      FDate2.Value = iDate1

      cmb_wgzt.Items.Clear()
      cmb_wgzt.Items.Add("全部")
      cmb_wgzt.Items.Add("已完工")
      cmb_wgzt.Items.Add("未完工")
      ' The fallback is the index left after Clear, so a missing setting leaves the filter as
      ' Clear left it.
      cmb_wgzt.SelectedIndex = InputUtil.ToInt(GetSetting(My.Application.Info.AssemblyName, Me.Name, Me.cmb_wgzt.Name, cmb_wgzt.SelectedIndex))
   
      Dim oEmpList = Tbl.T_Emp.GetManagers
      cmbDeptMangers.Items.Clear()
      cmbDeptMangers.DropDownStyle = ComboBoxStyle.DropDownList

      ' The empty first item gives a "no manager" choice, and DropDownList stops free text from
      ' being typed.
      cmbDeptMangers.Items.Add(String.Empty)
      For Each oItem In oEmpList
         cmbDeptMangers.Items.Add(oItem)
      Next

      _ctrlSetting = CtlSetting.Load(Me, mnuPrintSplit, mnuUpdateRefresh, mnuNextGXShowPrevCompleted)

      If Not HasNightTime() Then
         Panel_timeMode.Visible = False
      End If
      If Not HasCloseTimeAutoPause() Then
         Panel_AutoPause.Visible = False
      End If
      rdo_prevGx.Visible = mnuNextGXShowPrevCompleted.Checked

      InitForm()

      vsContent.MaxRows = 0
      ' The extension fills dictResult; its "TOPExSubFunc" text picks the sub-handler class. An
      ' unmatched name leaves g_TOPExFunc_SubFunc as it was.
      If g_TOPExFunc IsNot Nothing Then
         Dim dictResult As New Dictionary
         g_TOPExFunc.RptInitData_After(m_FClassTypeID, Me.ToolStrip1, Nothing, dictResult)

         Select Case dictResult.Txt("TOPExSubFunc")
            Case "PrileRia.App_EVROBEX" : g_TOPExFunc_SubFunc = New App_EVROBEX(Me)
            Case "PrileRia.App_BelneNor" : g_TOPExFunc_SubFunc = New App_BelneNor(Me)
            Case "PrileRia.App_BelneNorSC2" : g_TOPExFunc_SubFunc = New App_BelneNorSC2(Me)
            Case "PrileRia.App_PRINETO" : g_TOPExFunc_SubFunc = New App_PRINETO(Me)
            Case "PrileRia.App_DORTATIX" : g_TOPExFunc_SubFunc = New App_DORTATIX(Me)
            Case "PrileRia.App_YM" : g_TOPExFunc_SubFunc = New App_YM(Me)
            Case "PrileRia.App_LJ" : g_TOPExFunc_SubFunc = New App_LJ(Me)
            Case "PrileRia.App_SOLNONIX" : g_TOPExFunc_SubFunc = New App_SOLNONIX(Me)
         End Select
         If g_TOPExFunc_SubFunc IsNot Nothing Then
            SubFunc.g_TOPExFunc_SubFunc = g_TOPExFunc_SubFunc
            g_TOPExFunc_SubFunc.RptInitData_After()
         End If
      End If

      If MyEnv.oDictSysICProp.Bool("FGXSMShowBillNoBindGX") Then
         Me.txt_BillNoToGX.Visible = True
         Me.Label18.Visible = True

      End If


      ' Matches the logged-in user's name to an employee number. Without a match, the list is
      ' loaded straight through RefreshData instead of SetCurrentEmp.
      Dim empNumber As String = MyEnv.oConn.ExecuteScalar(String.Format("select fnumber from t_emp where fname='{0}'", Replace(MyEnv.CurrentUser.FName, "'", "''")))
      If Not String.IsNullOrEmpty(empNumber) Then
         SetCurrentEmp(empNumber)
      Else
         RefreshData()
      End If
      txtscan.Focus()
   End Sub

   Private ReadOnly Property ShowGxMode() As Integer
      Get
         '显示工序方式：0=所有工序，1=当前工序，2=前工序
         Dim rdos As RadioButton() = New RadioButton() {rdo_allGx, rdo_nowGx, rdo_prevGx}
         ' The returned index follows the array order, so 2 means rdo_prevGx. If no button is
         ' checked, the result is 0.
         For i As Integer = 0 To rdos.Length - 1
            If rdos(i).Checked Then Return i
         Next
         Return 0
      End Get
   End Property

   Private ReadOnly Property ShowStartMode() As Integer
      Get
         ' Gives 0 for rdo_qd and 1 for rdo_pg, and falls back to 0 when neither is checked.
         Dim rdos As RadioButton() = New RadioButton() {rdo_qd, rdo_pg}
         For i As Integer = 0 To rdos.Length - 1
            If rdos(i).Checked Then Return i
         Next
         Return 0
      End Get
   End Property

#Region "定时重算工作状态"
   ''' <summary>
   ''' 重算工作天/夜状态
   ''' </summary>
   Friend Sub ReStartTimer_OfficeWork(ByVal checkVisible As Boolean)
      ' With checkVisible set, nothing is armed while ControlUtil.IsFormIgnoreChange reports the
      ' form should ignore changes.
      If checkVisible Then
         If ControlUtil.IsFormIgnoreChange(Me) Then Exit Sub
      End If

      ' The timer is armed only when it is idle and not in auto-pause, so repeated calls do not
      ' restart a pending countdown.
      If FromAutoPause = False AndAlso Timer_pause.Enabled = False Then
         Timer_pause.Interval = 2000 '第一次检测等待2S
         Timer_pause.Enabled = True
         PictureBox_time.Image = My.Resources.time_circle
      End If
   End Sub

   Private Sub Timer_pause_OnlyCheck()
      If FromAutoPause Then Exit Sub

      Timer_pause_Tick(Nothing, Nothing)
   End Sub

   Private Sub Timer_pause_Tick(sender As Object, e As EventArgs) Handles Timer_pause.Tick
      Timer_pause.Enabled = False
      PictureBox_time.Image = My.Resources.time_out

      Dim timeMode As ETimeMode = If(radioBtn_timeMode_day.Checked, ETimeMode.Day, ETimeMode.Night)
      Dim workNow As DateTime = DBUtil.GetDBDateTime(GetDBConn)
      Dim nextTick As TimeSpan
      Dim workEnd As Date
      Dim allowEndStatus As Boolean
      ' GetWorkTimeStatus returns the status and also passes back nextTick, workEnd and
      ' allowEndStatus through its arguments.
      Dim timeStatus As ETimeStatus = GetWorkTimeStatus(timeMode, workNow, nextTick, workEnd, allowEndStatus)
      Dim newTimeStatus As Boolean

      ' Transitions are judged only when the previous tick saw office time. A closing-time pause
      ' therefore fires once per office-to-closing change.
      If _workStatus = ETimeStatus.OfficeTime Then
         '仅第一个试下班时间范围内，才判断NextTick
         Select Case timeStatus
            Case ETimeStatus.OfficeTime '仍为上班时间

            Case ETimeStatus.ClosingTime  '曾经有过上班时间
               If allowEndStatus Then
                  newTimeStatus = True
                  ' If the work end is already reached ignoring auto-pause, the new status is
                  ' dropped. Otherwise nextTick is zeroed, which stops further ticks after the
                  ' pause.
                  If IsWorkEnd_IgnoreAutoPause(Date.Now) Then
                     newTimeStatus = False
                  Else
                     nextTick = TimeSpan.Zero
                  End If
               End If

            Case ETimeStatus.OverTime '超时，可能没点【全部完成】，则不检测新状态
               ' A zero nextTick leaves the timer off until ReStartTimer_OfficeWork arms it again.
               nextTick = TimeSpan.Zero

         End Select
      End If

      ' This is stored before the pause check, so the next tick compares against the state seen
      ' now.
      _workStatus = timeStatus

      '检测到新状态
      If HasCloseTimeAutoPause() Then
         '影响批量暂停
         If newTimeStatus Then
            ' Only a real timer tick passes a non-Nothing e, so manual checks never batch-pause.
            If e IsNot Nothing Then   '自动检测
               Toast.ShowWarning(vsContent, "下班时间到了，将批量暂停未完工的工序。", 4000, True)
               SetBatchPause_All()
            End If
         End If
      End If

      If nextTick <> TimeSpan.Zero Then
         ' The wait is capped at C_Min_Interval_WorkStatus. A 90-minute nextTick (5,400,000 ms)
         ' becomes that cap whenever the cap is smaller, so the status is rechecked sooner.
         Dim tickSize As Integer = CInt(nextTick.TotalMilliseconds)
         If tickSize > C_Min_Interval_WorkStatus Then
            tickSize = C_Min_Interval_WorkStatus
         End If
         Timer_pause.Interval = tickSize
         Timer_pause.Enabled = True
         PictureBox_time.Image = My.Resources.time_circle
      End If

      ' The label is refreshed on every tick, whether or not another tick was scheduled.
      lbl_workTime.Text = GetWorkTimeStatusStr(timeMode, _workStatus)
   End Sub
#End Region

End Class
