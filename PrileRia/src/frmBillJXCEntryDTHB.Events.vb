' Runs a scanning form where a team leader's employee code fills the operation list (cmb_gx), and
' scans against a full order number are saved through three EntryStepHB objects bound to the
' start, pause and completion grids. CheckSteps creates the steps lazily and Resize lays them out.
' LoadData reloads all three grids, and RefreshData, which the timer tick and several
' operation-selection handlers call, clears the recorded last SQL before reloading. Both scan
' boxes require txt_BillNoToGX.Tag to hold the order number and an item to be selected in cmb_gx.
' _current_panel_index remembers which scan box last had focus, and GetCurrent_vsContent uses it.
Imports AxFPUSpreadADO
Imports BFO
Imports JYPublicBase
Imports JYPublicBase.TOPERP
Imports PrileRia.Tbl

Partial Friend Class frmBillJXCEntryDTHB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Makes FEmpCode the current leader only if an employee record loads and its duty name is the
    ''' leader duty. Either failure clears txtEmpCode, plays the undo sound and leaves currentEmp
    ''' unchanged. On success the operation combo is filled from the employee's FGXCode list, or
    ''' hidden with a warning when that lookup returns Nothing.
    ''' </summary>
    Private Sub SetCurrentEmp(FEmpCode As String)
        txtEmpCode.Text = FEmpCode
        Dim oEmp As New T_Emp(0, FEmpCode, False)
        If oEmp.LoadOne = False Then
            lbl_EmpName.Text = $"职员代码[{FEmpCode}]不存在"
            lbl_EmpName.ForeColor = Color.Red
            txtEmpCode.Text = String.Empty
            PlayWavSound(PlayWavTag.撤销)
            Exit Sub
        End If

        ' The duty name is found by joining t_emp.FDuty to t_submessage.FInterID, and any name
        ' other than the leader duty rejects the code.
        Dim FDuty = CStr(MyEnv.oConn.ExecuteScalar($"select tsub3.FName from t_emp te inner join t_submessage tsub3 on tsub3.finterid=te.Fduty where te.FItemID={oEmp.FItemID}"))
        If FDuty <> "组长" Then
            Toast.ShowError($"代码[{FEmpCode}]不是组长", 5000, True)
            txtEmpCode.Text = String.Empty
            PlayWavSound(PlayWavTag.撤销)
            Exit Sub
        End If
        lbl_EmpName.ForeColor = SystemColors.Highlight
        lbl_EmpName.Text = oEmp.FEmpName

        Dim bAllLimit As Boolean
        ' bAllLimit is read after this call to decide whether the first operation is preselected.
        Dim oVect = T_ICItem.GetList_KeyValue_By_FGXCodes(oEmp.FGXCode, bAllLimit)
        If oVect IsNot Nothing Then
            cmb_gx_label.Visible = True
            cmb_gx.Visible = True
            cmb_gx.Items.Clear()

            If oVect.Count > 0 Then
                For Each kv In oVect
                    cmb_gx.Items.Add(kv)
                Next
                ' Clearing the text leaves no operation chosen, so the user must pick one unless
                ' the next check preselects index 0.
                cmb_gx.Text = String.Empty
            End If
            If bAllLimit = True AndAlso oVect.Count > 0 Then
                cmb_gx.SelectedIndex = 0
            End If
        Else
            cmb_gx.Visible = False
            cmb_gx_label.Visible = False
            cmb_gx.Items.Clear()
            Toast.ShowWarning("职员资料需要设置工序代码,多个工序代码需要用英文逗号隔开", 4000, True)
        End If

        Dim oVectJT = T_GxJTEquipment.GetList_KeyValue_By_FJTNumbers(oEmp.FJTNumber, True, bAllLimit)
    
        ' currentEmp is written only after both checks pass, so a rejected code keeps the
        ' previously accepted leader.
        currentEmp.FEmpCode = FEmpCode
        currentEmp.FItemID = oEmp.FItemID
        currentEmp.FEmpName = oEmp.FEmpName

        Dim linkcount As Integer = 0
        linkcount = T_EmpLink.GetCount_Leader_LinkEmp(currentEmp.FItemID)
    End Sub

    ''' <summary>
    ''' Clearing FLastExeSql first means ShowQuerySQL cannot show a statement left over from before
    ''' this reload.
    ''' </summary>
    Public Sub RefreshData() Handles autoRefreshTimer.Tick
        MyEnv.oDictSysICProp("FLastExeSql") = ""
        LoadData()
    End Sub

    ''' <summary>
    ''' Focus returns to the first scan box whenever the form activates, so scanner input lands
    ''' there.
    ''' </summary>
    Private Sub frmBillJXCEntryDTHB_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated
        txtscan.Focus()
    End Sub

    Private Sub frmBillJXCEntryDTHB_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        ControlUtil.InitForm(Me)
        ' isLoaded is set before Resize is called by hand, so the guard in Resize lets this first
        ' layout run and ignores resize events raised earlier.
        isLoaded = True
        frmBillJXCEntryDTHB_Resize(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Lays out the three steps each time the form resizes. The last argument is the panel index
    ''' (0, 1, 2); the pause step gets no update panel and the end step gets no scan box.
    ''' </summary>
    Private Sub frmBillJXCEntryDTHB_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        If isLoaded = False Then Exit Sub
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        CheckSteps()

        stepStart.InitForm(picttop, txtscan, vsContent, Panel_update, Panel_foot, 0)
        stepPause.InitForm(picttop2, txtscan2, vsContent2, Nothing, Panel_foot2, 1)
        stepEnd.InitForm(picttop3, Nothing, vsContent3, Panel_update3, Panel_foot3, 2)
    End Sub

    ''' <summary>
    ''' All three steps are created together behind a single check on stepStart, so Resize and
    ''' LoadData can each be the first caller.
    ''' </summary>
    Private Sub CheckSteps()
        If stepStart Is Nothing Then
            stepStart = New EntryStepHB(Me, vsContent)
            stepPause = New EntryStepHB(Me, vsContent2)
            stepEnd = New EntryStepHB(Me, vsContent3)
        End If
    End Sub

    ''' <summary>
    ''' The start grid loads employee-operation data, while the pause and end grids load
    ''' serial-number data. The auto-pause check runs only when modWorkTime reports a close-time
    ''' auto-pause.
    ''' </summary>
    Private Sub LoadData()
        CheckSteps()
        stepStart.LoadEmpGXData()
        stepPause.LoadXLHGXData()
        stepEnd.LoadXLHGXData()

        If modWorkTime.HasCloseTimeAutoPause() Then
            Timer_pause_OnlyCheck()
        End If
    End Sub

    ''' <summary>
    ''' The serial output is switched off while the port is still open, and only then is the port
    ''' closed.
    ''' </summary>
    Private Sub frmBillJXCEntryDTHB_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If _ctrlSetting IsNot Nothing Then
            _ctrlSetting.Save()
        End If
        If _SerialPort.IsOpen Then
            SerialPort_OffClicked(Nothing, Nothing)
            _SerialPort.Close()
        End If
    End Sub

    Private Sub txtscan_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtscan.KeyDown
        ' Any runtime error in this handler jumps to L0 and is shown as a message box with the
        ' error description.
        On Error GoTo L0
        Dim KeyCode As Integer = eventArgs.KeyCode

        Dim txtNum As String
        ' Line breaks are stripped and the text trimmed. An empty box exits for every key, and
        ' keys other than Enter do nothing else.
        txtNum = Trim(Replace(txtscan.Text.Trim, vbCrLf, ""))

        If txtNum = "" Then
            Exit Sub
        End If

        If KeyCode = Keys.Enter Then
            Dim data = New T_GxTimeHB
            ' Saving needs an order number stored in the Tag and a selected operation. Each
            ' missing value stops with a toast on the related control.
            If txt_BillNoToGX.Tag Is Nothing Then
                Toast.ShowError(txt_BillNoToGX, "请先输入全程订单号", 1500, True)
                Exit Sub
            End If
            If cmb_gx.SelectedIndex < 0 Then
                Toast.ShowError(cmb_gx, "请选择一个工序", 1500, True)
                Exit Sub
            End If
            Dim FItemNumber = DirectCast(cmb_gx.SelectedItem, Item(Of String)).Value
            Dim FBillNo As String = CStr(txt_BillNoToGX.Tag)
            ' Quotes in the order number are doubled before it is embedded, and a missing
            ' icmakeflow row ends in the not-found toast.
            Dim sql = $"select FQtyTL,FInterID from icmakeflow where FBillNo = '{Replace(FBillNo, "'", "''")}'"
            Dim dt = MyEnv.oConn.Execute(sql)
            If dt.Rows.Count > 0 Then
                Dim dr = dt.Rows(0)
                Dim FQtyTL = DblD(dr, 0)
                ' The planned quantity is set to 0 here. In Complete mode ToMX is created with
                ' FQtyLP 0, and in other modes ToMX is left unset.
                data.FQtyJH = 0
                If Me.ActionMode = EGxState.Complete Then
                    data.ToMX = New T_GxTimeHB.ConfirmData With {.FQtyLP = 0}
                End If
                ' The save receives the action mode, the operation text (passed twice), the
                ' scanned text, the leader code and the textFQtyDD text. Afterwards the start grid
                ' reloads and the scan box is cleared.
                stepStart.ScanEmpSaveOne(
                ActionMode,
                cmb_gx.Text,
                Nothing,
                txtNum,
                txtEmpCode.Text,
                cmb_gx.Text,
                textFQtyDD.Text,
                Nothing,
                False,
                data)

                stepStart.LoadEmpGXData()
                txtscan.Text = ""
            Else

                Toast.ShowError(txt_BillNoToGX, "全程订单号不正确,找不到工单", 1500, True)
                Exit Sub
            End If
            ' Handled is set only on the Enter path that reaches the save.
            eventArgs.Handled = True
        End If
        Dim bCancel As Boolean = False
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "信息提示")
    End Sub

    ''' <summary>
    ''' Handles a serial-number scan: each Enter records one unit as started and then completed for
    ''' the selected operation on the order.
    ''' </summary>
    Private Sub txtscan2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtscan2.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        Dim txt = DirectCast(sender, TextBox)
        Dim txtNum = Trim(Replace(txt.Text, Environment.NewLine, ""))
        If String.IsNullOrEmpty(txtNum) Then
            Exit Sub
        End If

        ' Keeps only the text after the first '@' when something follows it. For example
        ' "A12@SN001" becomes "SN001", while "A12@" stays as it is.
        Dim i = txtNum.IndexOf("@"c)
        If i > -1 AndAlso txtNum.Length > i + 1 Then
            txtNum = txtNum.Substring(i + 1)
        End If

        Dim data = New T_GxTimeHB
        If txt_BillNoToGX.Tag Is Nothing Then
            Toast.ShowError(txt_BillNoToGX, "请先输入全程订单号", 1500, True)
            Exit Sub
        End If
        If cmb_gx.SelectedIndex < 0 Then
            Toast.ShowError(cmb_gx, "请选择一个工序", 1500, True)
            Exit Sub
        End If
        Dim FItemNumber = DirectCast(cmb_gx.SelectedItem, Item(Of String)).Value
        Dim FBillNo As String = CStr(txt_BillNoToGX.Tag)
        Dim sql = $"select FQtyTL,FInterID from icmakeflow where FBillNo = '{Replace(FBillNo, "'", "''")}'"
        Dim dt = MyEnv.oConn.Execute(sql)
        If dt.Rows.Count > 0 Then
            Dim dr = dt.Rows(0)
            Dim FQtyTL = DblD(dr, 0)
            data.FQtyJH = FQtyTL
            Dim icmakeflowInterID = IntD(dr, 1)
            ' Sums FQtyLP, FQtyBLP and FQtyBLPTZ over the order's detail rows for the selected
            ' operation number, which gives the quantity already reported.
            Dim sql1 = "select sum(fqtylp+FQtyBLP+FQtyBLPTZ) from ICMakeFlowEntryMX where finterid =" & icmakeflowInterID & " and fitemidnumber = '" & Replace(FItemNumber, "'", "''") & "'"
            Dim FQtyYP As Double = InputUtil.ToDbl(MyEnv.oConn.ExecuteScalar(sql1))

            data.ToMX = New T_GxTimeHB.ConfirmData
            ' Remaining = FQtyTL − reported. For example 50 − 49.5 = 0.5 is rejected, while 50 −
            ' 48 = 2 passes and is then overwritten with 1, so each scan reports exactly one unit.
            data.ToMX.FQtyLP = FQtyTL - FQtyYP
            If data.ToMX.FQtyLP < 1 Then
                Toast.ShowError(txt_BillNoToGX, "单据剩余可生产数量不足1,请检查", 1500, True)
                Exit Sub
            End If
            data.ToMX.FQtyLP = 1


            ' Start and Complete are saved in that order with the same data object. A failed start
            ' skips the completion, and either failure exits before the grid reload, so the scan
            ' text stays in the box.
            Dim ret = stepPause.ScanXLHSaveOne(EGxState.Start, txtNum, False, data)
            If ret = False Then
                Exit Sub
            Else
                ret = stepPause.ScanXLHSaveOne(EGxState.Complete, txtNum, False, data)
                If ret = False Then
                    Exit Sub
                Else
                    ' The serial output is pulsed only when the port is open and a delay is set:
                    ' it turns on now and off after the delay. For example, 1.5 seconds gives an
                    ' off call after 1500 ms.
                    If _SerialPort.IsOpen AndAlso _SerialPort_DelaySecond > 0 Then
                        SerialPort_OnClicked(Nothing, Nothing)
                        ThreadUtil.InvokeDelay(
                        Sub()
                            SerialPort_OffClicked(Nothing, Nothing)
                        End Sub, CInt(_SerialPort_DelaySecond * 1000))
                    End If
                End If
            End If

            stepPause.LoadXLHGXData()

            txt.Text = ""
        Else
            Toast.ShowError(txt_BillNoToGX, "全程订单号不正确,找不到工单", 1500, True)
        End If
    End Sub

    Private Sub vsContent_DblClick(eventSender As Object, eventArgs As _DSpreadEvents_DblClickEvent) Handles vsContent.DblClick
        ' Only a double-click on the header row (Row ≤ 0) sorts, by the clicked column. One
        ' RowSorter is created on first use and reused.
        If eventArgs.Row > 0 Then Exit Sub

        If _rowSorter Is Nothing Then _rowSorter = New BFO.DBGridUtil.RowSorter
        _rowSorter.Sort(DirectCast(eventSender, AxfpSpread), eventArgs.Col, -1)
    End Sub

    Private Sub vsContent_KeyDownEvent(eventSender As Object, eventArgs As CellKeyEventArgs) Handles vsContent.KeyDownEvent
        ' The spread's Col is pointed at the active column before DataField(-1) is read. Of the
        ' listed keys, only F6 acts, through SetGridCellF6.
        vsContent.Col = vsContent.ActiveCol
        Dim field As String = vsContent.DataField(-1)

        Select Case eventArgs.KeyCode
            Case Keys.F3
            Case Keys.F4
            Case Keys.F5
            Case Keys.F6
                Call SetGridCellF6(vsContent, eventArgs, field)
            Case Keys.F7
            Case Keys.F8
                Exit Sub
            Case Keys.F12
        End Select
    End Sub

    ''' <summary>
    ''' Maps a step state to its grid. An argument equal to the enum's default value counts as
    ''' omitted and is replaced by _current_panel_index. Unmatched states return Nothing.
    ''' </summary>
    Private Function GetCurrent_vsContent(Optional state As EGxState = Nothing) As AxfpSpread
        If state = Nothing Then state = _current_panel_index
        Dim vs As AxfpSpread = Nothing
        Select Case state
            Case EGxState.Start
                vs = vsContent
            Case EGxState.Pause
                vs = vsContent2
            Case EGxState.Complete
                vs = vsContent3
            Case Else
        End Select
        Return vs
    End Function

    ''' <summary>
    ''' The focused scan box is highlighted and its panel becomes current.
    ''' </summary>
    Private Sub txtscan_Enter(sender As Object, e As EventArgs) Handles txtscan.Enter, txtscan2.Enter
        Dim txt = DirectCast(sender, TextBox)
        txt.BackColor = SystemColors.Info
        Select Case txt.Name
            Case "txtscan"
                _current_panel_index = EGxState.Start
            Case "txtscan2"
                _current_panel_index = EGxState.Pause
            Case "txtscan3"
                _current_panel_index = EGxState.Complete
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Leave sets the same index that Enter set, so the panel of the last scan box used stays
    ''' current after focus moves to other controls.
    ''' </summary>
    Private Sub txtscan_Leave(sender As Object, e As EventArgs) Handles txtscan.Leave, txtscan2.Leave
        Dim txt = CType(sender, TextBox)
        txt.BackColor = SystemColors.Window
        Select Case txt.Name
            Case "txtscan"
                _current_panel_index = EGxState.Start
            Case "txtscan2"
                _current_panel_index = EGxState.Pause
            Case "txtscan3"
                _current_panel_index = EGxState.Complete
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Always refreshes first. It then shows a price for the order's product only when the order,
    ''' the operation item and the product all resolve to ids of 1 or more. The price column is
    ''' named from the operation's FItemID, so 123 gives FHBGX123, and it is read only for products
    ''' with FIsHBDJ=1. Otherwise txtprice keeps its old text.
    ''' </summary>
    Private Sub cmb_gx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_gx.SelectedIndexChanged
        RefreshData()
        If Me.txt_BillNoToGX.Tag Is Nothing Then
            Exit Sub
        End If
        Dim BillNo As String = CStr(txt_BillNoToGX.Tag)
        If String.IsNullOrEmpty(BillNo) Then
            Exit Sub
        End If
        If cmb_gx.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim item1 = DirectCast(cmb_gx.SelectedItem, Item(Of String))
        If item1 Is Nothing Then
            Exit Sub
        End If
        Dim FItemID As Integer = CInt(MyEnv.oConn.ExecuteScalar($"select FItemID from t_icitem where FNumber='{Replace(item1.Value, "'", "''")}'"))
        If FItemID < 1 Then
            Exit Sub
        End If
        Dim makeflowFItemID As Integer = CInt(MyEnv.oConn.ExecuteScalar($"select fitemid from icmakeflow where FBillNo='{Replace(BillNo, "'", "''")}'"))
        If makeflowFItemID < 1 Then
            Exit Sub
        End If
        Dim fieldColumn = $"FHBGX{FItemID}"

        Dim dt = MyEnv.oConn.Execute($"select FNumber,FName,FModel,{fieldColumn} from t_icitem where fitemid={makeflowFItemID} and FIsHBDJ=1")
        If dt.Rows.Count > 0 Then
            Dim dr = dt.Rows(0)
            txtprice.Text = DecD(dr, 3).ToString
        End If

    End Sub

    ''' <summary>
    ''' Opens a multi-select of defect reasons limited to the selected operation number, then writes
    ''' them as comma-joined "Name(qty)" pairs. For example, rows with quantities 2 and 1 give
    ''' "Name1(2),Name2(1)". Val turns a blank quantity into 0.
    ''' </summary>
    Private Sub txt_FBLYY3_DoubleClick(sender As Object, e As EventArgs) Handles txt_FBLYY3.DoubleClick
        Dim dict As New Dictionary
        If cmb_gx.SelectedIndex < 0 Then Return
        Dim item1 As Item(Of String) = cmb_gx.SelectedItem
        dict("FItemIDNumber") = item1.Value
        Dim oVect = g_oSel.ShowSelectStaticMult(GetDBConn(), "SelFBLYY", "选择不良原因",
                                                "select tit.FNumber as fitemidnumber,tit.FName as fitemidname,t1.Fname,'' as FQty,'' as FSel" &
                                                " from T_ItemWB t1" &
                                                " left join t_item tit on t1.FItemID = tit.FItemID and t1.FItemClassID = tit.FItemClassID" &
                                                " where 1=1 and t1.FItemClassID =4 and tit.FNumber ='" & Replace(CStr(dict("FItemIDNumber")), "'", "''") & "'" & " order by t1.FID",
                                                "工序代码,工序名称,不良原因,数量,选择", "500,600,1000,800,300", False, "", 0, g_UserID, Nothing)
        Dim strSL As Double
        If Not oVect Is Nothing Then
            Dim i As Integer
            Dim strresult As String = String.Empty
            Dim dct As Dictionary = Nothing
            ' Selected rows are read from index 1 through UBound.
            For i = 1 To oVect.UBound
                dct = oVect.Item(i)
                strSL += Val(dct("FQty"))
                If strresult = "" Then
                    strresult = dct("FName") & "(" & Val(dct("FQty")) & ")"
                Else
                    strresult = strresult & "," & dct("FName") & "(" & Val(dct("FQty")) & ")"
                End If
            Next i
            Dim myFQtyYL As Double = 0
            Double.TryParse(txt_FQtyBLP3.Text, myFQtyYL)

            ' A new selection replaces the earlier reasons. It does not add to them.
            txt_FBLYY3.Text = strresult
        End If
    End Sub

    ''' <summary>
    ''' F7 opens the same reason selector as a double-click.
    ''' </summary>
    Private Sub txt_FBLYY3_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FBLYY3.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                txt_FBLYY3_DoubleClick(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' F2 shows the last query SQL unless the start grid has focus.
    ''' </summary>
    Private Sub frmBillJXCEntryDTHB_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F2
                If vsContent.Focused Then
                    Exit Sub
                End If

                ShowQuerySQL()
        End Select
    End Sub

    ''' <summary>
    ''' Shows the SQL stored under FLastExeSql, or a prompt to refresh when it is blank.
    ''' </summary>
    Private Sub ShowQuerySQL()
        Dim sSql As String = ""
        sSql = MyEnv.oDictSysICProp.Txt("FLastExeSql")
        If sSql.Trim <> "" Then
            FrmRlt.ShowDialog(sSql, False, MessageBoxIcon.None)
        Else
            FrmRlt.ShowDialog("未能获取到最近一次查询SQL语句，请先点击【刷新】按钮！", False, MessageBoxIcon.None)
        End If
    End Sub
    ''' <summary>
    ''' Lists the combo's items as FNumber/FName rows in a selector. A pick sets the combo text to
    ''' the chosen name and refreshes, and a cancel changes nothing.
    ''' </summary>
    Private Sub cmbgxF7()
        Dim VectAll As New Vector
        For Each item2 In cmb_gx.Items
            Dim item1 As Item(Of String) = item2
            Dim dict1 As New Dictionary
            dict1("FNumber") = item1.Value
            dict1("FName") = item1.Label
            VectAll.Add(dict1)
        Next

        Dim RowsTitle As New List(Of BFO.Tbl.T_TblListTitle)
        RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序代码", .FRepFld = "FNumber", .FRepWid = 2})
        RowsTitle.Add(New BFO.Tbl.T_TblListTitle With {.FRepCap = "工序名称", .FRepFld = "FName", .FRepWid = 2})
        Dim dict As Dictionary = g_oSel.ShowSelectStaticVect("SelDTZTGX", "选择工序", VectAll, RowsTitle, Nothing)
        If Not dict Is Nothing Then
            cmb_gx.Text = dict.Txt("FName")

            RefreshData()
        End If
    End Sub
    ''' <summary>
    ''' F7 opens the selector and returns. Enter with nothing selected matches the typed text
    ''' against each item's Value (the operation code) and selects the first match. Every other key
    ''' exits without refreshing.
    ''' </summary>
    Private Sub cmb_gx_KeyDown(sender As Object, e As KeyEventArgs) Handles cmb_gx.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                cmbgxF7()
                Exit Sub
            Case Keys.Enter
            Case Else
                Exit Sub
        End Select
        If cmb_gx.SelectedIndex >= 0 Then
        Else
            If cmb_gx.Items IsNot Nothing AndAlso cmb_gx.Items.Count > 0 Then
                Dim ob As Object
                For Each ob In cmb_gx.Items
                    Dim gxItem = DirectCast(ob, Item(Of String))
                    If gxItem.Value = cmb_gx.Text Then
                        cmb_gx.SelectedItem = ob
                        Exit For
                    End If
                Next
            End If
        End If
        ' Refreshes on Enter even when no item matched the typed text.
        RefreshData()
    End Sub

    Private Sub cmb_gx_Click(sender As Object, e As EventArgs) Handles cmb_gx.Click
        ' Two clicks within 200 ms open the selector. For example, clicks at 0 and 150 ms open it,
        ' but clicks at 0 and 300 ms only record the new time. Opening the selector does not
        ' update the stored time.
        If Date.Now - dtCmbLastClick < New TimeSpan(0, 0, 0, 0, 200) Then
            cmbgxF7()
            Exit Sub
        Else
            dtCmbLastClick = Date.Now
        End If
    End Sub

    ''' <summary>
    ''' Returns a vector whose first element is a header dictionary for the planning entry
    ''' (FInterID, FEntryID), followed by one dictionary (FItemID, funitid) for each item under the
    ''' configured operation group. The header adds today's date, the user, a bill type, a new
    ''' FBillNoGS and the quantity still unplanned.
    ''' </summary>
    Public Function GetLatestCPJHGX(env As Env, FInterID As Integer, FItemID As Integer, FEntryID As Integer) As Vector
        Dim oVect As New Vector
        Dim sql As String
        sql = "select u1.FRouteNum,u1.fnote as fexplanation,u1.fupc" _
                        & ",v1.fbillno as fmobillno,u1.finterid as fmointerid,u1.fentryid as fmoentryid,u1.fitemid" _
                        & ",v1.ftranid,u1.fdatejh" _
                        & ",u1.fauxqty as fqtydd,(u1.fauxqty-u1.FAuxCommitQty) as fqtyun" _
                        & ",u1.fauxname1 as ftext1,tic.fnumber as fitemidnumber,tic.fname as fitemidname" _
                        & " from icmrp v1 inner join icmrpentry u1 on v1.finterid=u1.finterid" _
                        & " inner join t_icitem tic on tic.fitemid=u1.fitemid" _
                        & " where u1.finterid = " & FInterID _
                        & " and u1.fentryid = " & FEntryID
        Dim ds As ADODB.Recordset = DBUtil.GetRecordSet(env.oConn, sql, False)
        Dim FBillNo As String
        Dim oDict As Dictionary
        oDict = DBUtil.PackageRecord(ds, Nothing)

        oDict("FDate") = Today
        oDict("FBillerID") = g_UserID
        ' The bill type is the FInterID of a type-43 t_SubMessage row whose name is not the
        ' standard-flow name.
        oDict("FBillTypeID") = Val(DBUtil.GetFieldValue(env.oConn, "select FInterID from t_SubMessage where FTypeID =43 and FName <> '标准流程'"))

        oDict("FItemIDNumber") = ds.Fields("FItemIDNumber").Value
        oDict("FItemIDName") = ds.Fields("FItemIDName").Value

        FBillNo = CStr(oDict.Item("FMOBillNo"))


        ' The next FBillNoGS comes from the highest existing one for this order: the piece
        ' GetSplitString returns at index 1 is incremented and padded to three digits. For
        ' example, with "MO100" and a piece of "007", the result is "MO100-008". GetNewFBillNoGS
        ' then gives the final value.
        Dim LastSeqFBillNo = CStr(DBUtil.GetFieldValue(env.oConn, "select max(fbillnogs) from icmakeflow where fmointerid=" & FInterID))
        Dim FBillNoGS = FBillNo & "-" & (Val(GetSplitString(LastSeqFBillNo, "-", 1)) + 1).ToString.PadLeft(3, "0"c)
        FBillNoGS = TOPERP.modNewBillFunc.GetNewFBillNoGS(env, 99, 0, "", oDict.Item("FDate"), FBillNoGS, False, "", 0)
        oDict.Item("FBillNoGS") = FBillNoGS

        ' FQtyTL = entry fauxqty − sum of FQtyTL over non-cancelled flows for this entry, floored
        ' at 0. For example, 100 − 60 = 40, while 100 − 120 = −20 is stored as 0.
        Dim Val_FQtyTL = Val(DBUtil.GetFieldValue(env.oConn, "select sum(FQtyTL) from icmakeflow where FCancellation =0 and fmointerid=" & FInterID & " and fmoentryid = " & FEntryID))
        oDict.Item("FQtyTL") = Val(DBUtil.GetFieldValue(env.oConn, "select fauxqty from icmrpentry where finterid=" & FInterID & " and fentryid = " & FEntryID)) - Val_FQtyTL
        If Val(oDict.Item("FQtyTL")) < 0 Then oDict.Item("FQtyTL") = 0


        oVect.Add(oDict)
        ' Items are those whose parent is the non-detail class-4 group item whose number is the
        ' FItemGXGroupNumber system property. An empty result throws a customer exception.
        Dim ds_icitem = env.oConn.Execute($"select t1.FItemID, t1.FUnitID
from t_icitem t1 
inner join t_item tit on tit.FItemID=t1.FParentID and tit.FItemClassID=4 and tit.FDetail=0 and tit.FNumber='{Replace(env.oDictSysICProp.Txt("FItemGXGroupNumber"), "'", "''")}'")
        If ds_icitem.Rows.Count < 1 Then
            Throw New Ex.CustomerException("工序没有设置", False)
        End If
        For Each ditem As DataRow In ds_icitem.Rows
            oDict = New Dictionary
            oDict("FItemID") = IntD(ditem, 0)
            oDict("funitid") = IntD(ditem, 1)
            oVect.Add(oDict)
        Next
        Return oVect
    End Function

End Class
