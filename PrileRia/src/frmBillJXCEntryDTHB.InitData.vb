' Initialises a form with three grids, a toolstrip and a work-hours timer. InitData loads the list
' parameters, hides the panels for features that are switched off, builds the grids and selects
' the employee whose name matches the logged-in user. It then adds a menu that drives a relay
' board over a serial port. The port choice, the relay type and the on/off commands all share
' _SerialPort and _RelayType, and replies come back through the port's DataReceived handler, which
' checks each frame. Timer_pause compares database time with work hours and keeps _workStatus
' between ticks. Employee codes that are typed, scanned or picked all end in SetCurrentEmp.
Imports BFO
Imports BFO.Tbl
Imports System.Data.OleDb
Imports BFO.Common
Imports BFO.DBUtil
Imports BFO.MathUtil
Imports JYExcExpImp
Imports System.IO.Ports

Partial Friend Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form

    Sub InitData()
        m_Tbl = "T_GxTime"

        ' The list parameters depend on m_FClassTypeID, so that field must be set before InitData
        ' runs; the caption on the next line reads FRepName from them.
        m_oListPara = GetLocListParam(m_FClassTypeID)

        Me.Text = m_oListPara.Txt("FRepName") & "         -          " & g_AcctName & "      -      " & (DirectCast(MyEnv.CurrentUser, BFO.Tbl.T_User)).FName

        '先清空一下MyEmmp
        MyEnv.MyEmp = Nothing

        Dim Mgrs As List(Of Tbl.T_Emp) = Tbl.T_Emp.GetManagers()

        ' Control settings are loaded before the feature checks, so the panel hiding below acts on
        ' the restored layout.
        _ctrlSetting = CtlSetting.Load(Me)
        ' The panels are only hidden here, never shown, so their visibility when a feature is on
        ' comes from the designer or the loaded settings.
        If HasNightTime() = False Then
            Panel_timeMode.Visible = False
        End If

        If HasCloseTimeAutoPause() = False Then
            Panel_AutoPause.Visible = False
        End If

        ' InitForm defines the grid columns, so clearing the rows of vsContent must come after it.
        InitForm()

        vsContent.MaxRows = 0
        ' The bill-number box and its label are only made visible here; when the flag is off they
        ' keep whatever visibility they already have.
        If MyEnv.oDictSysICProp.Bool("FGXSMShowBillNoBindGX") Then
            txt_BillNoToGX.Visible = True
            Label18.Visible = True
        End If

        ' The current user's name is matched against t_emp.fname with single quotes doubled, so a
        ' name such as O'Neil becomes O''Neil inside the literal. ExecuteScalar yields the fnumber
        ' of the first matching row, and when no employee has that name the current employee stays
        ' unset.
        Dim tmpEmpCode As String = MyEnv.oConn.ExecuteScalar($"select fnumber from t_emp where fname='{Replace((DirectCast(MyEnv.CurrentUser, BFO.Tbl.T_User)).FName, "'", "''")}'")
        If Not String.IsNullOrEmpty(tmpEmpCode) Then
            SetCurrentEmp(tmpEmpCode)
        End If

        txtscan.Focus()

        ' The relay menu is added last, after every other control is in place.
        AddHBButton()
    End Sub

    Private Sub AddHBButton()
        '--------华邦专用-----------2021年4月17日15:04:02
        With ToolStrip1
            Dim mnu As New ToolStripDropDownButton()
            mnu.Image = My.Resources._10设置
            mnu.Text = "华邦专用"
            mnu.TextImageRelation = TextImageRelation.ImageAboveText
            ' Both inserts use Count - 1, so the new items land just before the toolstrip's last
            ' item. With items A, B, Exit the menu goes in at index 2, giving A, B, menu, Exit,
            ' and then the separator goes in at index 3, giving A, B, menu, separator, Exit.
            .Items.Insert(.Items.Count - 1, mnu)
            .Items.Insert(.Items.Count - 1, New ToolStripSeparator)


            Dim menuSerialPort As ToolStripMenuItem = New ToolStripMenuItem()
            menuSerialPort.Text = "串口"
            mnu.DropDownItems.Add(menuSerialPort)

            Dim ports() As String = SerialPort.GetPortNames()
            ' The port object is created even when no ports exist, so later null checks on
            ' _SerialPort pass. In that case the menu shows only the no-port caption and no
            ' handlers or relay items are added.
            _SerialPort = New RelaySerialPort

            If ports.Length = 0 Then
                menuSerialPort.Text = "(未连接串口)"
                Return
            End If

            AddHandler _SerialPort.DataReceived, AddressOf SerialPort_SerialDataReceived
            ' One handler on the parent menu serves every port item; it reads the port name from
            ' the clicked item's text.
            AddHandler menuSerialPort.DropDownItemClicked, AddressOf SerialPort_DropDownItemClicked
            For Each port As String In ports
                Dim menu_actSerialPort As New ToolStripMenuItem()
                menu_actSerialPort.Text = port
                menuSerialPort.DropDownItems.Add(menu_actSerialPort)
            Next

            Dim menu_RelayType As New ToolStripMenuItem("继电器类型")
            menu_RelayType.DropDownItems.Add(New ToolStripMenuItem("四路"))
            menu_RelayType.DropDownItems.Add(New ToolStripMenuItem("一路(LCUS_1)"))
            AddHandler menu_RelayType.DropDownItemClicked, AddressOf SerialPortType_DropDownItemClicked
            ' Calls the type handler directly with the second item, so the relay type and the
            ' receive threshold are set before any port is opened. The handler reaches the parent
            ' through OwnerItem, which already works here because the item belongs to
            ' menu_RelayType even though that menu is not yet on mnu.
            SerialPortType_DropDownItemClicked(Nothing, New ToolStripItemClickedEventArgs(menu_RelayType.DropDownItems(1)))
            mnu.DropDownItems.Add(menu_RelayType)

            mnu.DropDownItems.Add(New ToolStripSeparator)

            Dim menu_SerialPort_OnClicked As New ToolStripMenuItem()
            menu_SerialPort_OnClicked.Text = $"继电器{_SerialPort_Num}打开"
            AddHandler menu_SerialPort_OnClicked.Click, AddressOf SerialPort_OnClicked
            Dim menu_SerialPort_OffClicked As New ToolStripMenuItem()
            menu_SerialPort_OffClicked.Text = $"继电器{_SerialPort_Num}关闭"
            AddHandler menu_SerialPort_OffClicked.Click, AddressOf SerialPort_OffClicked

            mnu.DropDownItems.AddRange({menu_SerialPort_OnClicked, menu_SerialPort_OffClicked})

            ' The delay is stored per form type and m_FClassTypeID through the VB
            ' GetSetting/SaveSetting store, with 5 seconds as the default. Text that
            ' Single.TryParse cannot read also falls back to 5.
            Dim delayStr As String = GetSetting(My.Application.Info.AssemblyName, Me.GetType.Name, m_FClassTypeID, 5)
            If Not Single.TryParse(delayStr, _SerialPort_DelaySecond) Then
                _SerialPort_DelaySecond = 5
            End If
            Dim delayName As String = "常开后延迟常闭时间"
            Dim menu_SerialPort_SettingDelaySecond As New ToolStripMenuItem()
            menu_SerialPort_SettingDelaySecond.Text = $"{delayName}（{_SerialPort_DelaySecond}s）"
            AddHandler menu_SerialPort_SettingDelaySecond.Click, Sub(sender2 As Object, e2 As EventArgs)
                                                                     Dim str = InputBox($"请设置{delayName}(秒):", Title:=delayName, DefaultResponse:=_SerialPort_DelaySecond)
                                                                     ' Val reads the leading number, so "2.5" gives 2.5
                                                                     ' and "3s" gives 3. A cancelled box returns an empty
                                                                     ' string, which gives 0 and so shows the error.
                                                                     Dim seconds As Single = Val(str)
                                                                     If seconds <= 0 Then
                                                                         MsgBoxEx.ShowError("设置参数无效", , Me)
                                                                     Else
                                                                         SaveSetting(My.Application.Info.AssemblyName, Me.GetType.Name, m_FClassTypeID, seconds)
                                                                         menu_SerialPort_SettingDelaySecond.Text = $"{delayName}（{seconds}s）"
                                                                         _SerialPort_DelaySecond = seconds
                                                                     End If
                                                                 End Sub
            mnu.DropDownItems.Add(New ToolStripSeparator)
            mnu.DropDownItems.Add(menu_SerialPort_SettingDelaySecond)
        End With
    End Sub
    ''' <summary>
    ''' A call with sender Nothing counts as automatic: it shows the "system" toast and writes no
    ''' trace. A menu click shows the manual toast and also logs the command.
    ''' </summary>
    Private Sub SerialPort_OnClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _SerialPort Is Nothing Then Return
            ' Opening here reuses whatever PortName was last set on _SerialPort.
            If Not _SerialPort.IsOpen() Then
                _SerialPort.Open()
            End If
            Dim bcc As New BoardCommandClass(If(_RelayType = RelayType.OneWay, 1, 0), _RelayType)
            bcc.CommandBitOn(1)
            ' Stale input is discarded before the write so that the next frame the DataReceived
            ' handler reads is the board's reply to this command.
            _SerialPort.DiscardInBuffer()
            _SerialPort.Write(bcc.SendBuffHex, 0, bcc.SendBuffHex.Length)
            If sender Is Nothing Then
                Toast.ShowSuccess("系统自动发送打开指令：" & bcc.SendStr, 2000, True)
            Else
                Toast.ShowSuccess("手动发送打开指令：" & bcc.SendStr, 2000, True)
                Log.Trace("手动发送打开指令：" & bcc.SendStr)
            End If
        Catch ex As Exception
            BFO.MessageBox.ShowError(ex, Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors SerialPort_OnClicked, except that the command is built with CommandBitOff.
    ''' </summary>
    Private Sub SerialPort_OffClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _SerialPort Is Nothing Then Return
            If Not _SerialPort.IsOpen() Then
                _SerialPort.Open()
            End If
            Dim bcc As New BoardCommandClass(If(_RelayType = RelayType.OneWay, 1, 0), _RelayType)
            bcc.CommandBitOff(1)
            _SerialPort.DiscardInBuffer()
            _SerialPort.Write(bcc.SendBuffHex, 0, bcc.SendBuffHex.Length)
            If sender Is Nothing Then
                Toast.ShowSuccess("系统自动发送关闭指令：" & bcc.SendStr, 2000, True)
            Else
                Toast.ShowSuccess("手动发送关闭指令：" & bcc.SendStr, 2000, True)
                Log.Trace("手动发送关闭指令：" & bcc.SendStr)
            End If
        Catch ex As Exception
            BFO.MessageBox.ShowError(ex, Nothing, 0)
        End Try
    End Sub
    Private Sub SerialPortType_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Dim menu_actSerialPort As ToolStripMenuItem = DirectCast(e.ClickedItem, ToolStripMenuItem)
        Dim menu_SerialPort As ToolStripMenuItem = DirectCast(menu_actSerialPort.OwnerItem, ToolStripMenuItem)
        ' The relay type comes from the item's position in the menu, so the menu order must match
        ' the RelayType values. Any index that matches neither value falls to FourWay in the Case
        ' Else branch.
        Dim curRelayType As RelayType = menu_SerialPort.DropDownItems.IndexOf(menu_actSerialPort)
        Dim tmp As ToolStripMenuItem
        For Each tmp In menu_SerialPort.DropDownItems
            tmp.Checked = False
        Next
        menu_actSerialPort.Checked = True
        Select Case curRelayType
            Case RelayType.OneWay
                _RelayType = RelayType.OneWay
                ' The threshold is set to the frame size of the chosen type, so DataReceived is
                ' raised once a full frame has arrived.
                _SerialPort.ReceivedBytesThreshold = BUFF_HEX_SIZE_ONEWAY
            Case RelayType.FourWay
                _RelayType = RelayType.FourWay
                _SerialPort.ReceivedBytesThreshold = BUFF_HEX_SIZE_FOURWAY
            Case Else
                _RelayType = RelayType.FourWay
                _SerialPort.ReceivedBytesThreshold = BUFF_HEX_SIZE_FOURWAY
        End Select
    End Sub
    Private Sub SerialPort_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        Dim menu_actSerialPort As ToolStripMenuItem = DirectCast(e.ClickedItem, ToolStripMenuItem)
        ' Clicking the port that is already open closes it, unticked, and leaves it closed. Clicking
        ' another port clears the ticks and opens the new one.
        If _SerialPort.IsOpen Then
            ' PortName can be changed only while the port is closed, so the open port is closed
            ' first in both branches.
            _SerialPort.Close()
            If _SerialPort.PortName = menu_actSerialPort.Text Then
                menu_actSerialPort.Checked = False
                Return
            Else
                Dim portMenu As ToolStripMenuItem = DirectCast(menu_actSerialPort.OwnerItem, ToolStripMenuItem)
                Dim pMenu As ToolStripMenuItem
                For Each pMenu In portMenu.DropDownItems
                    If pMenu.Checked Then
                        pMenu.Checked = False
                    End If
                Next

            End If
        End If
        _SerialPort.ReadTimeout = 100     '' 串口接收超时    以毫秒为单位
        _SerialPort.WriteTimeout = 100    '' 串口发送超时    以毫秒为单位
        _SerialPort.BaudRate = 9600       '' 波特率
        _SerialPort.DataBits = 8          '' 数据位
        _SerialPort.StopBits = StopBits.One '停止位 1
        _SerialPort.Parity = Parity.None     '' 无奇偶校验位
        ' Port settings are 9600 baud, 8 data bits, no parity and one stop bit, with 100 ms read
        ' and write timeouts. The threshold follows _RelayType, as in the type handler.
        _SerialPort.ReceivedBytesThreshold = If(_RelayType = RelayType.OneWay, BUFF_HEX_SIZE_ONEWAY, BUFF_HEX_SIZE_FOURWAY)

        Try
            _SerialPort.PortName = menu_actSerialPort.Text
            _SerialPort.Open()
            menu_actSerialPort.Checked = True
            Toast.ShowSuccess($"串口{ _SerialPort.PortName }已打开", 2000, True)
        Catch ex As Exception
            ' On failure the error is shown as a toast instead of a dialog; the item keeps its port
            ' name, so a later click tries the port again.
            Toast.ShowError($"串口{ menu_actSerialPort.Text }打开异常，请检查是否已经打开：{ex.Message}", 5000, True)
        End Try
    End Sub
    Private Sub SerialPort_SerialDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)
        ' The expected frame length follows the current relay type. The reply is accepted only
        ' when the port's threshold, the byte count read and the three header bytes all match, and
        ' then the last byte must equal GetCheckSum.
        Dim frameLen As Integer = If(_RelayType = RelayType.OneWay, BUFF_HEX_SIZE_ONEWAY, BUFF_HEX_SIZE_FOURWAY)
        Dim ReceiveBuff(frameLen - 1) As Byte
        If _SerialPort.ReceivedBytesThreshold = frameLen Then
            If _SerialPort.Read(ReceiveBuff, 0, frameLen) = frameLen Then
                Dim tmp As Byte = GetCheckSum(ReceiveBuff, frameLen)
                If ReceiveBuff(0) = HEAD0 And ReceiveBuff(1) = HEAD1 And ReceiveBuff(2) = DEVICE_CLASS Then

                    ' Byte 3 of the reply is shown in hex as the relay's tag in the toast.
                    Dim switchTag As String = DecToHex(ReceiveBuff(3))
                    If ReceiveBuff(frameLen - 1) = tmp Then

                        Toast.ShowSuccess($"继电器{switchTag} 返回正常", 2000, True)
                    Else
                        Toast.ShowError($"继电器{switchTag} 返回错误", 5000, True)
                        Log.Trace($"继电器{switchTag} 返回错误")
                    End If
                Else
                    Toast.ShowError($"继电器  {ReceiveBuff(0)} {ReceiveBuff(1)} {ReceiveBuff(2)}", 5000, True)
                    String.Format($"继电器  {ReceiveBuff(0)} {ReceiveBuff(1)} {ReceiveBuff(2)}")
                End If

            Else
                Toast.ShowError($"继电器 ReceiveBuff != {frameLen}", 5000, True)
                String.Format($"继电器 ReceiveBuff != {frameLen}")
            End If

        Else
            Toast.ShowError($"继电器 ReceivedBytesThreshold != {frameLen}", 5000, True)
            String.Format($"继电器 ReceivedBytesThreshold != {frameLen}")
        End If
    End Sub
    ''' <summary>
    ''' Sums bytes 0 to k-2 and keeps the sum modulo 256, leaving out the last byte, which holds the
    ''' received checksum. For a 4-byte frame 200, 100, 1, x the sum is 301, so x must be 45.
    ''' </summary>
    Private Function GetCheckSum(ByVal ReceiveBuffer() As Byte, ByVal k As Byte) As Byte
        Dim i As Byte
        Dim CheckSum As Integer
        CheckSum = 0
        For i = 0 To k - 2
            CheckSum = CheckSum + ReceiveBuffer(i)
        Next
        CheckSum = CheckSum Mod 256
        GetCheckSum = CheckSum
    End Function

#Region "暂停时间"
    ''' <summary>
    ''' Maps the checked radio button to a state: RadioButton3 gives 1, RadioButton2 gives 2 and
    ''' RadioButton1 gives 3. With none checked it returns Nothing, which is the enum's default
    ''' value.
    ''' </summary>
    Private ReadOnly Property ActionMode As EGxState
        Get
            Dim FEvents() As RadioButton = {RadioButton3, RadioButton2, RadioButton1}
            For i As Integer = 0 To FEvents.Length - 1
                If FEvents(i).Checked Then
                    Return CType(i + 1, EGxState)
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' 启动暂停倒计时定时器（轮询）
    ''' </summary>
    Friend Sub ReStartTimer_OfficeWork(ByVal checkVisible As Boolean)
        '2020年7月10日09:41:46----关闭非连接状态自动刷新
        If checkVisible Then
            ' When checkVisible is set, the check is skipped while ControlUtil.IsFormIgnoreChange
            ' reports that changes should be ignored.
            If ControlUtil.IsFormIgnoreChange(Me) Then
                Return
            End If
        End If

        If FromAutoPause Then Return
        ' The timer starts only if it is not already running, so repeated calls do not push back a
        ' pending check. The first check comes 2 seconds later.
        If Not Timer_pause.Enabled Then
            Timer_pause.Interval = 2000
            Timer_pause.Enabled = True
            PictureBox_time.Image = My.Resources.time_circle
        End If
    End Sub

    Private Sub Timer_pause_OnlyCheck()
        If FromAutoPause Then Return

        ' Runs the tick at once with e as Nothing, which marks the run as forced and suppresses
        ' the closing-time warning toast.
        Timer_pause_Tick(Nothing, Nothing)
    End Sub

    Private Sub Timer_pause_Tick(sender As Object, e As EventArgs) Handles Timer_pause.Tick
        ' The timer is stopped first and re-armed only at the end when time to work end remains,
        ' so ticks never overlap, and a zero span leaves polling off with the time_out image
        ' shown.
        Timer_pause.Enabled = False
        PictureBox_time.Image = My.Resources.time_out

        Dim timeMode As ETimeMode = CType(IIf(radioBtn_timeMode_day.Checked, ETimeMode.Day, ETimeMode.Night), ETimeMode)

        ' Uses database time rather than the local clock, so every client judges work hours by the
        ' same clock.
        Dim dbNow As DateTime = DBUtil.GetDBDateTime(MdlMain.GetDBConn())

        Dim sSpanToWorkEnd As TimeSpan = TimeSpan.Zero
        Dim dtNextWorkEnd As DateTime
        Dim oFindOld As Boolean
        Dim _workStatus_new As ETimeStatus = GetWorkTimeStatus(timeMode, dbNow, sSpanToWorkEnd, dtNextWorkEnd, oFindOld)

        Dim needAutoPause As Boolean

        ' Only a move out of OfficeTime is acted on. The comparison reads the previous
        ' _workStatus, so it must come before the assignment below.
        If _workStatus = ETimeStatus.OfficeTime Then
            Select Case _workStatus_new
                Case ETimeStatus.OfficeTime

                Case ETimeStatus.ClosingTime
                    ' The closing-time pause applies only when GetWorkTimeStatus reported
                    ' oFindOld; when IsWorkEnd_IgnoreAutoPause holds for the current local time,
                    ' the pause is cancelled.
                    If Not oFindOld Then Exit Select
                    needAutoPause = True

                    If IsWorkEnd_IgnoreAutoPause(Now) Then
                        needAutoPause = False
                    Else
                        ' The span is zeroed when pausing and on overtime, so the timer is not
                        ' re-armed after the change.
                        sSpanToWorkEnd = TimeSpan.Zero
                    End If

                Case ETimeStatus.OverTime
                    sSpanToWorkEnd = TimeSpan.Zero
            End Select
        End If
        _workStatus = _workStatus_new


        '-------------------------

        If HasCloseTimeAutoPause Then
            ' A tick raised by the timer has non-null event args, while Timer_pause_OnlyCheck
            ' passes Nothing; only timer-driven ticks show the warning.
            Dim isForceLastOne As Boolean = e Is Nothing
            If needAutoPause Then
                If Not isForceLastOne Then
                    Toast.ShowWarning(vsContent, "下班时间到了，将批量暂停未完工的工序。", 4000, True)
                End If
            End If
        End If

        ' The timer is re-armed with whichever is smaller: the time left to work end or
        ' C_Min_Interval_WorkStatus. With 30 minutes left (1,800,000 ms) and a cap of 180000, the
        ' next check runs in 180 s.
        If sSpanToWorkEnd <> TimeSpan.Zero Then
            ' TotalMilliseconds is converted to Integer on assignment, which rounds the fractional
            ' milliseconds.
            Dim intervalMs As Integer = sSpanToWorkEnd.TotalMilliseconds
            If intervalMs > C_Min_Interval_WorkStatus Then
                intervalMs = C_Min_Interval_WorkStatus
            End If
            Timer_pause.Interval = intervalMs
            Timer_pause.Enabled = True
            PictureBox_time.Image = My.Resources.time_circle
        End If

        ' The label always shows the status just computed, even when the timer is left off.
        lbl_workTime.Text = GetWorkTimeStatusStr(timeMode, _workStatus)
    End Sub

    ''' <summary>
    ''' Only the day button is wired, so its CheckedChanged event runs both when day is chosen and
    ''' when it is cleared, re-checking the status either way.
    ''' </summary>
    Private Sub radioBtn_timeMode_CheckedChanged(sender As Object, e As EventArgs) Handles radioBtn_timeMode_day.CheckedChanged
        '2020年7月10日09:41:46----关闭非连接状态自动刷新
        If ControlUtil.IsFormIgnoreChange(Me) Then
            Return
        End If
        Timer_pause_OnlyCheck()
    End Sub

    Private Sub PictureBox_time_Click(sender As Object, e As EventArgs) Handles PictureBox_time.Click

        Dim timeMode As ETimeMode = CType(IIf(radioBtn_timeMode_day.Checked, ETimeMode.Day, ETimeMode.Night), ETimeMode)

        Dim sSpanToWorkEnd As TimeSpan = TimeSpan.Zero
        Dim dtNextWorkEnd As DateTime
        Dim oFindOld As Boolean
        ' Uses the local clock, Now, where Timer_pause_Tick uses database time. Closing and
        ' overtime only name the period, while office time also shows the end time and the time
        ' left.
        Select Case GetWorkTimeStatus(timeMode, Now, sSpanToWorkEnd, dtNextWorkEnd, oFindOld)
            Case ETimeStatus.OfficeTime
                Toast.ShowSuccess(PictureBox_time, $"现在是正班时间，正班下班时间为{DateUtil.ToDateTimeStr(dtNextWorkEnd)}, 离下班还有 {DateUtil.ToTimeStr(sSpanToWorkEnd)}.", 2000, True)
            Case ETimeStatus.ClosingTime
                Toast.ShowInfo(PictureBox_time, "现在是下班时间", 3000, True)
            Case ETimeStatus.OverTime
                Toast.ShowInfo(PictureBox_time, "现在是加班时间", 3000, True)
        End Select
    End Sub

#End Region

#Region "  控件 "
    Friend Sub InitForm()
        '修改一下布局
        Frame1.Top = ToolStrip1.Height + 4
        ' The controls are stacked below the toolstrip with 4-pixel gaps, and the three top
        ' pictures share one Top.
        picttop.Top = Frame1.Top + Frame1.Height + 4
        picttop2.Top = picttop.Top
        picttop3.Top = picttop.Top
        Me.lbl_EmpName.Text = String.Empty

        ' One BaseSysICProp built from gDictSysICProp sets the row heights of all three grids.
        Dim baseSysIC_Prop As New BaseSysICProp(gDictSysICProp)

        InitStartEntry(vsContent, baseSysIC_Prop)
        InitEntry(vsContent2, baseSysIC_Prop)
        InitEndEntry(vsContent3, baseSysIC_Prop)

    End Sub
    Private Sub InitStartEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BFO.BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True, False)

        Dim m_tblListTitles As New List(Of T_TblListTitle)

        ' Each entry gives the field key, caption, OleDb type and width. Columns of width 0
        ' (FBillNo, FAction, FID and FIDWG) take no visible space, and FRate shows 4 decimal
        ' places.
        m_tblListTitles.Add(New T_TblListTitle("FSel", "选择", OleDbType.Boolean, 500, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FGXCode", "工序代码", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FGXName", "工序名称", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FBillNo", "单号", OleDbType.VarChar, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FNumber", "职员代码", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FName", "职员名称", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FAction", "状态ID", OleDbType.Integer, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FID", "FID", OleDbType.Integer, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FIDWG", "FIDWG", OleDbType.Integer, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FActionName", "状态", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FRate", "工资系数", OleDbType.Numeric, 1000, False, 0) With {.FDecPlaces = 4})
        m_tblListTitles.Add(New T_TblListTitle("FTime", "操作时间", OleDbType.DBDate, 2000, False, 0))
        DBGridUtil.SetGridColsInit(vsContent, m_tblListTitles, False)
    End Sub
    Private Sub InitEndEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BFO.BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True, False)

        Dim m_tblListTitles As New List(Of T_TblListTitle)

        ' This grid has the same columns as the one built by InitEntry, plus a FReason column.
        m_tblListTitles.Add(New T_TblListTitle("FInterID", "单据内码", OleDbType.Integer, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FGXCode", "工序代码", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FNumber", "序列号", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FReason", "不良原因", OleDbType.VarChar, 2000, False, 0))

        m_tblListTitles.Add(New T_TblListTitle("FTime", "同步时间", OleDbType.DBDate, 2000, False, 0))
        DBGridUtil.SetGridColsInit(vsContent, m_tblListTitles, False)
    End Sub
    Private Sub InitEntry(ByVal vsContent As AxFPUSpreadADO.AxfpSpread, ByVal _SysICProp As BFO.BaseSysICProp)
        vsContent.OperationMode = FPUSpreadADO.OperationModeConstants.OperationModeRow
        DBGridUtil.SetGridRowsHeigh(vsContent, _SysICProp, True, False)

        Dim m_tblListTitles As New List(Of T_TblListTitle)

        m_tblListTitles.Add(New T_TblListTitle("FInterID", "单据内码", OleDbType.Integer, 0, True, 0))
        m_tblListTitles.Add(New T_TblListTitle("FGXCode", "工序代码", OleDbType.VarChar, 1000, False, 0))
        m_tblListTitles.Add(New T_TblListTitle("FNumber", "序列号", OleDbType.VarChar, 1000, False, 0))

        m_tblListTitles.Add(New T_TblListTitle("FTime", "同步时间", OleDbType.DBDate, 2000, False, 0))
        DBGridUtil.SetGridColsInit(vsContent, m_tblListTitles, False)
    End Sub
    Private Sub ActBar_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        ' Items that ControlUtil.IsMenuIgnoreItemClicked flags are skipped before the dispatch by
        ' name.
        If ControlUtil.IsMenuIgnoreItemClicked(eventArgs) Then Return
        CallButtonClick(eventArgs.ClickedItem)
    End Sub

    Private Sub CallButtonClick(ByVal tool As ToolStripItem)
        ' Any error raised while the refresh or close handlers run jumps to L0 and is shown in a
        ' message box.
        On Error GoTo L0
        Dim m_Parameters As New BFO.Vector

        Select Case tool.Name
            Case mnurefresh.Name
                RefreshData()
            Case mnuexit.Name
                Me.Close()
        End Select
        Dim blnIsWork As Boolean = False
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "信息提示")

    End Sub
#End Region

    Private Sub mnuAutoRefresh_CheckStateChanged(sender As Object, e As EventArgs) Handles mnuAutoRefresh.CheckStateChanged
        Dim menuitem As ToolStripMenuItem = mnuAutoRefresh
        Try
            If menuitem.CheckState = CheckState.Checked Then
                '选择时间
                Dim str = InputBox($"请设置刷新频率(秒)：", "自动刷新设置", "60")
                If String.IsNullOrEmpty(str) Then
                    ' Setting CheckState to Unchecked raises this event again, and that nested
                    ' call runs the Else branch and stops autoRefreshTimer.
                    menuitem.CheckState = CheckState.Unchecked
                Else
                    Dim second As Integer = 0
                    If Integer.TryParse(str, second) Then
                        If second > 0 Then
                            autoRefreshTimer.Interval = second * 1000
                            autoRefreshTimer.Start()
                        Else
                            menuitem.CheckState = CheckState.Unchecked
                            ' The box is unchecked before the throw, so the catch below reports a
                            ' zero, negative or non-numeric entry with the timer already stopped.
                            Throw New Ex.CustomerException("刷新频率必须大于0秒", False)
                        End If
                    Else
                        menuitem.CheckState = CheckState.Unchecked
                        Throw New Ex.CustomerException("输入的数字不规范", False)
                    End If
                End If
            Else
                autoRefreshTimer.Stop()
            End If
        Catch ex As Exception
            BFO.MessageBox.ShowError(ex, Nothing, 0)
        End Try
    End Sub

#Region "职员"

    Private Sub txtEmpCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEmpCode.KeyDown
        Select Case e.KeyCode
            ' F7 opens the selector as a double-click would, Enter applies the typed code, and
            ' every other key is ignored.
            Case Keys.F7
                txtEmpCode_DoubleClick(sender, e)
                Return
            Case Keys.Enter
            Case Else
                Return
        End Select

        If txtEmpCode.Text.Length = 0 Then
            Return
        End If
        If currentEmp.FEmpCode IsNot Nothing Then
            If currentEmp.FEmpCode.Length > 0 Then
                ' When a scan is appended to the previous code, that prefix is removed. With
                ' current code E01, the text E01E02 becomes E02 and the caret moves to its end.
                If txtEmpCode.Text.StartsWith(currentEmp.FEmpCode) And txtEmpCode.Text.Length > currentEmp.FEmpCode.Length Then
                    txtEmpCode.Text = txtEmpCode.Text.Substring(currentEmp.FEmpCode.Length)
                    txtEmpCode.SelectionStart = txtEmpCode.Text.Length
                End If
            End If
        End If
        SetCurrentEmp(txtEmpCode.Text)
    End Sub

    Private Sub txtEmpCode_DoubleClick(sender As Object, e As EventArgs) Handles txtEmpCode.DoubleClick

        Dim sGXZDDepartMentToEmp As String = MdlMain.MyEnv.oDictSysICProp.Txt("FGXZDDepartMentToEmp")
        If Not String.IsNullOrEmpty(sGXZDDepartMentToEmp) Then
            ' Lists only employees whose department number starts with the configured value
            ' followed by a dot, with quotes doubled. A value of 01 matches 01.02, but not 01
            ' itself or 010.1.
            Dim selDict As Dictionary = g_oSel.ShowSelectStatic(MyEnv.oConn, "SelEmpBindGX", "当前工序职员", $"select a.fnumber,a.fname,tdp.fname as FDeptIDName,tdp.fnumber as FDeptIDNumber from t_emp a inner join t_Department tdp on a.FDepartmentID = tdp.FItemID and tdp.fnumber like '{Replace(sGXZDDepartMentToEmp, "'", "''")}.%'", "编码,姓名,部门名称,部门编码", "1000,1000,1000,1000", True, "", 0, "", 0, Nothing)
            If selDict IsNot Nothing Then
                ' A cancelled selector returns Nothing, and the current employee is then left
                ' unchanged.
                SetCurrentEmp(selDict("FNumber"))
            End If
        Else
            Dim selDict As Dictionary = g_oSel.ShowSelect("SelEmp", GetDBConn(), GetDbConnLoc(), "", False, 0, "", g_UserID, 0, Nothing, Nothing)
            If selDict IsNot Nothing Then
                SetCurrentEmp(selDict("FNumber"))
            End If
        End If

    End Sub
#End Region

End Class
