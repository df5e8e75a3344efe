' The HB scan form (frmBillJXCEntryDTHB), as Rpt28501 opens it when the host's extension
' object is App_HB: employee-code and serial scanning, cancel and delete, the defect-reason picker,
' refresh and the relay menu.
Public Class HbTests
    Implements IDisposable

    ''' <summary>
    ''' The constructor moves the step's item to this id, so the product's price column is named
    ''' from it: FHBGX9001, priced 2.5.
    ''' </summary>
    Private Const StepId As Integer = 9001
    Private ReadOnly env As BFO.Env
    ''' <summary>
    ''' FInterID of the routing sheet MKFL001, the key the detail-row counts below filter
    ''' ICMakeFlowEntryMX by.
    ''' </summary>
    Private ReadOnly sheetId As Integer

    ''' <summary>
    ''' A team leader E01 named like the signed-in user, with step GX01 (FItemID 9001, price 2.5 on
    ''' the product), workers W01/W02, and an order UPC1 whose routing sheet MKFL001 is of 10 pieces.
    ''' </summary>
    Public Sub New()
        ' The App_HB extension makes Rpt28501 open the HB form. xUnit builds a new instance per
        ' case, so every case starts from emptied business tables.
        env = HostEnvironment("App_HB")
        Clean(env)
        Dim c = env.oConn
        c.ExecuteNonQuery("insert into t_submessage(FTypeID,FName) values(0,'组长')")
        ' The id of the duty 组长; it goes into E01's FDuty, which is what lets E01 sign in, while
        ' W01 without it is refused.
        Dim duty = CInt(c.ExecuteScalar("select LAST_INSERT_ID()"))
        Dim gx = AddStep(env, "GX01", "装配")
        c.ExecuteNonQuery("update t_icitem set FItemID=@p0 where FItemID=@p1", StepId, gx)
        ' Clean deletes rows, not columns, so the column may remain from an earlier case; "if not
        ' exists" keeps the alter from failing then.
        c.ExecuteNonQuery($"alter table t_icitem add column if not exists FHBGX{StepId} decimal(28,10) default 0")
        ' E01 is named administrator, the signed-in user's name, which is how the form opens with
        ' E01 already in the code box.
        c.ExecuteNonQuery("update t_emp set FDuty=@p0 where FItemID=@p1", duty, AddEmp(env, "E01", "administrator", "GX01"))
        AddEmp(env, "W01", "工人一")
        AddEmp(env, "W02", "工人二")
        Dim productId = AddItem(env, "P01", "产品")
        c.ExecuteNonQuery($"update t_icitem set FIsHBDJ=1, FHBGX{StepId}=2.5 where FItemID=@p0", productId)
        c.ExecuteNonQuery("insert into icmrp(FBillNo) values('MO001')")
        Dim mo = CInt(c.ExecuteScalar("select LAST_INSERT_ID()"))
        c.ExecuteNonQuery("insert into icmrpentry(FInterID,FEntryID,FItemID,FUPC,FAuxQty) values(@p0,1,@p1,'UPC1',10)", mo, productId)
        sheetId = AddSheet(env, "MKFL001", productId, 10, StepId)
        c.ExecuteNonQuery("update icmakeflow set FUPC='UPC1',FMOInterID=@p0,FMOEntryID=1 where FInterID=@p1", mo, sheetId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>Opens the form as the host does and enters the order number.</summary>
    Private Function OpenHB(Optional order As String = "UPC1") As Form
        Host.HostEnv.CreateEntry("PrileRia.Rpt28501").Show(env)
        Pump(100)
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTHB")
        ' Passing Nothing leaves the order box empty, so a case can sign in a leader first and
        ' scan the order itself.
        If order IsNot Nothing Then Scan(Ctl(Of TextBox)(f, "txt_BillNoToGX"), order)
        Return f
    End Function

    Private Function Grid(f As Form, name As String) As AxFPUSpreadADO.AxfpSpread
        Return Ctl(Of AxFPUSpreadADO.AxfpSpread)(f, name)
    End Function

    Private Function Count(sql As String, ParamArray args As Object()) As Integer
        Return CInt(env.oConn.ExecuteScalar(sql, args))
    End Function

    ''' <summary>The texts of the toasts now shown.</summary>
    Private Function Toasts() As List(Of String)
        ' A toast is recognised by its caption being one of the four levels; its message is the
        ' text of its first control. Only toasts still open are seen.
        Return Application.OpenForms.Cast(Of Form).Where(Function(x) {"error", "warning", "info", "success"}.Contains(x.Text)) _
            .Select(Function(x) x.Controls(0).Text).ToList()
    End Function

    Private Sub Radio(f As Form, name As String)
        Ctl(Of RadioButton)(f, name).Checked = True
    End Sub

    <Fact>
    Public Sub Opens_with_leader_and_finds_the_sheet_of_an_order_with_the_step_price()
        Dim f = OpenHB()
        Assert.Equal("E01", Ctl(Of TextBox)(f, "txtEmpCode").Text)
        Assert.Equal("administrator", Ctl(Of Label)(f, "lbl_EmpName").Text)
        Assert.Equal("装配", Ctl(Of ComboBox)(f, "cmb_gx").Text)
        Assert.Equal("MKFL001", Ctl(Of TextBox)(f, "txt_BillNoToGX").Tag)
        Assert.Equal(2.5, Val(Ctl(Of TextBox)(f, "txtprice").Text))
    End Sub

    Private Function Actions(emp As String) As String
        ' FXLH='' keeps out the rows of serial scans, and the FID order gives bookings in
        ' sequence: "1,3" is a start followed by a completion.
        Dim dt = env.oConn.ExecuteTable("select FAction from t_gxtime where FEmpCode='" & emp & "' and FXLH='' order by FID")
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Function

    <Fact>
    Public Sub Worker_code_scan_starts_pauses_and_completes()
        env.oConn.ExecuteNonQuery("update t_emp set FJTNumber='JT7' where FNumber='W01'")
        Dim f = OpenHB()
        Dim box = Ctl(Of TextBox)(f, "txtscan")
        ' RadioButton3 books starts (action 1), RadioButton2 pauses (2) and RadioButton1
        ' completions (3), as the expected Actions strings show.
        Radio(f, "RadioButton3") : Scan(box, "W01") : Scan(box, "W02")
        Radio(f, "RadioButton2") : Scan(box, "W01")
        Radio(f, "RadioButton1") : Scan(box, "W02")
        Assert.Equal("1,2", Actions("W01"))
        ' a scan with no machine takes the worker's own
        Assert.Equal("JT7", CStr(env.oConn.ExecuteScalar("select FJTNumber from t_gxtime where FEmpCode='W01' and FAction=1")))
        Assert.Equal("1,3", Actions("W02"))
        ' The completion of W02 also writes one detail row on the sheet, holding the step number
        ' and the worker's name.
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0 and FItemIDNumber='GX01' and FEntryText2='工人二'", sheetId))
        Dim vs = Grid(f, "vsContent")
        Assert.Equal("暂停,完工", vs.Txt("FActionName", 1) & "," & vs.Txt("FActionName", 2))
    End Sub

    <Fact>
    Public Sub Serial_scan_books_a_good_piece_and_Button1_a_defective_one()
        Dim f = OpenHB()
        ' Only the part after "@" is kept as the serial. One scan books a good piece plus a start
        ' and a completion row, and TextBox1 counts it.
        Scan(Ctl(Of TextBox)(f, "txtscan2"), "LBL@SN001")
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0 and FXLH='SN001' and FQtyLP=1", sheetId))
        Assert.Equal("1,3", CStr(env.oConn.ExecuteScalar("select group_concat(FAction order by FID) from t_gxtime where FXLH='SN001'")))
        Assert.Equal("1", Ctl(Of TextBox)(f, "TextBox1").Text)
        ' A serial typed without "@" after a scan follows the line break that Enter left in the box.
        Scan(Ctl(Of TextBox)(f, "txtscan2"), vbLf & "SN003")
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0 and FXLH='SN003'", sheetId))

        Ctl(Of TextBox)(f, "txt_FQtyBLP3").Text = "SN002"
        Ctl(Of TextBox)(f, "txt_FBLYY3").Text = "划伤(1)"
        ' Button1 books the serial in txt_FQtyBLP3 as defective with the reason text in
        ' txt_FBLYY3; TextBox2 then counts one defective piece.
        Ctl(Of Button)(f, "Button1").PerformClick()
        Pump(50)
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0 and FXLH='SN002' and FQtyBLP=1 and FBLYY='划伤(1)'", sheetId))
        Assert.Equal("1", Ctl(Of TextBox)(f, "TextBox2").Text)
    End Sub

    ''' <summary>Ticks the FSel box of a row of a grid (1-based), as a click on it does.</summary>
    Private Sub Tick(vs As AxFPUSpreadADO.AxfpSpread, row As Integer)
        ' Rows is 0-based, while the 1-based row and the column order from GetColOrder are both
        ' lowered by one.
        vs.Rows(row - 1).Cells(vs.GetColOrder("FSel") - 1).Value = True
    End Sub

    ''' <summary>A minute passes: the scans so far move a minute back (the form orders a worker's rows by time).</summary>
    Private Sub MinutePasses()
        ' Moves earlier scans a minute back so that actions booked next sort after them by time,
        ' even within the same second.
        env.oConn.ExecuteNonQuery("update t_gxtime set FActionTime=FActionTime - interval 1 minute")
    End Sub

    Private Sub AnswerYes()
        ' Registered before the click, because the confirmation box it answers is modal and the
        ' click does not return until it closes.
        AnswerDialog(Sub(dlg) dlg.DialogResult = DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub Run_ticked_rows_cancel_a_row_and_delete_serials()
        Dim f = OpenHB()
        Dim box = Ctl(Of TextBox)(f, "txtscan")
        Radio(f, "RadioButton3") : Scan(box, "W01") : Scan(box, "W02")
        MinutePasses()
        Dim vs = Grid(f, "vsContent")
        Tick(vs, 1) : Tick(vs, 2)
        Radio(f, "RadioButton1")
        ' Button2 runs the chosen action, here completion, on every ticked row: both workers get
        ' "1,3" and one detail row each, two in all.
        Ctl(Of Button)(f, "Button2").PerformClick()
        Pump(50)
        Assert.Equal("1,3", Actions("W01"))
        Assert.Equal("1,3", Actions("W02"))
        Assert.Equal(2, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0", sheetId))

        ' Cancelling a completion also removes its detail row and unlinks the start.
        Tick(vs, 2)
        AnswerYes()
        Ctl(Of Button)(f, "btn_delete").PerformClick()
        Pump(50)
        Assert.Equal("1", Actions("W02"))
        ' Only W02's start is left, so the single-value Count reads its FIDWG, now 0.
        Assert.Equal(0, Count("select FIDWG from t_gxtime where FEmpCode='W02'"))
        Assert.Equal("工人一", CStr(env.oConn.ExecuteScalar("select group_concat(FEntryText2) from ICMakeFlowEntryMX where FInterID=@p0", sheetId)))
        Assert.Equal("1,3", Actions("W01"))

        Scan(Ctl(Of TextBox)(f, "txtscan2"), "SN001")
        Scan(Ctl(Of TextBox)(f, "txtscan2"), "SN002")
        Ctl(Of TextBox)(f, "txt_FQtyBLP3").Text = "SN003"
        Ctl(Of Button)(f, "Button1").PerformClick()
        Pump(50)
        Dim vs2 = Grid(f, "vsContent2")
        ' The delete buttons of the serial grids act on the active row, not on ticks; row 1 of
        ' vsContent2 holds SN001, row 1 of vsContent3 the defective SN003.
        vs2.SetActiveCell(vs2.GetColOrder("FGXCode"), 1)
        AnswerYes()
        Ctl(Of Button)(f, "btn_delete2").PerformClick()
        Pump(50)
        Dim vs3 = Grid(f, "vsContent3")
        vs3.SetActiveCell(vs3.GetColOrder("FGXCode"), 1)
        AnswerYes()
        Ctl(Of Button)(f, "btn_delete3").PerformClick()
        Pump(50)
        Assert.Equal("SN002", CStr(env.oConn.ExecuteScalar("select group_concat(FXLH) from ICMakeFlowEntryMX where FInterID=@p0 and FXLH<>''", sheetId)))
        Assert.Equal("SN002,SN002", CStr(env.oConn.ExecuteScalar("select group_concat(FXLH order by FID) from t_gxtime where FXLH<>''")))
        ' After both deletes only SN002 is left: its detail row, its start and completion rows,
        ' and a good count of 1 on the sheet entry, down from 2.
        Assert.Equal(1, CInt(env.oConn.ExecuteScalar("select FQtyLP from ICMakeFlowEntry where FInterID=@p0", sheetId)))
    End Sub

    ''' <summary>Clicks a menu item as a user does: the item's Click, then its drop-down's ItemClicked.</summary>
    Private Sub ClickItem(item As ToolStripItem)
        item.PerformClick()
        ' PerformClick raises only Click; the drop-down's ItemClicked, which the form also
        ' handles, comes from the protected OnItemClicked, called here by reflection.
        CallMethod(item.Owner, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
        Pump(20)
    End Sub

    Private Function MenuItem(parent As ToolStripDropDownItem, text As String) As ToolStripMenuItem
        ' Matches on the start of the text, so an item whose caption runs on still matches; First
        ' throws when none does.
        Return parent.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(x) x.Text.StartsWith(text))
    End Function

    ''' <summary>Answers the next InputBox with a text.</summary>
    Private Sub AnswerInput(text As String)
        AnswerDialog(Sub(dlg)
                         ' Fills the first text box of the input dialog and closes it with OK.
                         AllControls(dlg).OfType(Of TextBox)().First().Text = text
                         dlg.DialogResult = DialogResult.OK
                     End Sub)
    End Sub

    <Fact>
    Public Sub Defect_reason_picker_refresh_and_auto_refresh()
        env.oConn.ExecuteNonQuery("insert into t_item(FItemID,FItemClassID,FNumber,FName,FDetail) values(@p0,4,'GX01','装配',1)", StepId)
        ' Puts the step into t_item and gives it the defect reason 划伤, so the F7 picker has one
        ' row.
        env.oConn.ExecuteNonQuery("insert into t_itemwb(FItemID,FItemClassID,FName) values(@p0,4,'划伤')", StepId)
        Dim f = OpenHB()
        Dim serial = Ctl(Of TextBox)(f, "txt_FQtyBLP3")
        serial.Text = "SN009"
        AnswerDialog(Sub(dlg)
                         Dim dt = CType(CType(dlg, BFO.Common.FrmSelect).Grid.DataSource, DataTable)
                         dt.Rows(0)("FSel") = True
                         dt.Rows(0)("FQty") = "2"
                         dlg.DialogResult = DialogResult.OK
                     End Sub)
        PressKey(Ctl(Of TextBox)(f, "txt_FBLYY3"), Keys.F7)
        ' The picked reason is written with its quantity in parentheses, here 2, and the serial
        ' box keeps its text.
        Assert.Equal("划伤(2)", Ctl(Of TextBox)(f, "txt_FBLYY3").Text)
        Assert.Equal("SN009", serial.Text)

        ' The search box filters the worker rows.
        Radio(f, "RadioButton3") : Scan(Ctl(Of TextBox)(f, "txtscan"), "W01") : Scan(Ctl(Of TextBox)(f, "txtscan"), "W02")
        Scan(Ctl(Of TextBox)(f, "txtss"), "工人二")
        ' Searching "工人二" leaves W02's row alone in the worker grid.
        Assert.Equal(1, Grid(f, "vsContent").MaxRows)
        Assert.Equal("W02", Grid(f, "vsContent").Txt("FNumber", 1))
        Ctl(Of TextBox)(f, "txtss").Text = ""

        ' Rows booked elsewhere show on 刷新, and by the auto-refresh timer.
        Dim vs2 = Grid(f, "vsContent2")
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FItemIDNumber,FXLH,FQtyLP) values(@p0,'GX01','SNX1',1)", sheetId)
        ClickTool(f, "mnurefresh")
        Assert.Equal(1, vs2.MaxRows)
        AnswerInput("1")
        ClickItem(MenuItem(CType(Tool(f, "mnurefresh"), ToolStripSplitButton), "自动刷新"))
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FItemIDNumber,FXLH,FQtyLP) values(@p0,'GX01','SNX2',1)", sheetId)
        Pump(1500)
        ' With the interval answered as "1", the timer fires within the 1.5 s pump and the second
        ' inserted row SNX2 appears.
        Assert.Equal(2, vs2.MaxRows)
    End Sub

    Private Const RelayPort As String = "/dev/ttyUSB-hb8"
    Private Const SparePort As String = "/dev/ttyUSB-hb9"
    ''' <summary>
    ''' How many hex bytes of RelayPort's log lines earlier calls of Frames have already returned.
    ''' </summary>
    Private _relayRead As Integer

    ''' <summary>The bytes the relay board stand-in logged since the last call, as hex ("A0 01 01 A2"), waiting up to 2 s for n bytes.</summary>
    Private Function Frames(n As Integer) As String
        Dim until = DateTime.Now.AddSeconds(2)
        Dim data As String() = {}
        Do
            Pump(50)
            If IO.File.Exists(BFO.Log.FilePath) Then
                ' The whole log is reread on every pass, the bytes after the port name split into
                ' hex tokens, and the ones already returned skipped.
                data = IO.File.ReadAllLines(BFO.Log.FilePath).Where(Function(l) l.Contains("[relay] " & RelayPort & " ")) _
                    .SelectMany(Function(l) l.Substring(l.IndexOf(RelayPort) + RelayPort.Length).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)) _
                    .Skip(_relayRead).ToArray()
            End If
        Loop Until data.Length >= n OrElse DateTime.Now > until
        ' All new bytes are counted as read, even beyond n; with n = 0 the loop runs once and just
        ' passes over what is logged.
        _relayRead += data.Length
        Return String.Join(" ", data)
    End Function

    <Fact>
    Public Sub Relay_menu_opens_the_port_and_sends_the_board_frames()
        Using board As New Host.RelayBoard(RelayPort)
            Frames(0) ' what earlier runs logged is passed over
            Dim spare As New Host.RelayBoard(SparePort)
            Dim f = OpenHB()
            Dim hb = CType(Tool(f, "mnuexit").Owner.Items.OfType(Of ToolStripDropDownButton)().First(Function(x) x.Text = "华邦专用"), ToolStripDropDownButton)
            Dim ports = MenuItem(hb, "串口")
            ' Opens the relay port; the tick shows it is the one in use.
            ClickItem(MenuItem(ports, RelayPort))
            Assert.True(MenuItem(ports, RelayPort).Checked)

            ' One-way (LCUS_1) is the type ticked at start: A0, address 1, state, sum.
            ClickItem(MenuItem(hb, "继电器0打开"))
            ' The last byte is the sum of the others: A0 + 01 + 01 = A2, and switching off gives
            ' A0 + 01 + 00 = A1.
            Assert.Equal("A0 01 01 A2", Frames(4))
            ClickItem(MenuItem(hb, "继电器0关闭"))
            Assert.Equal("A0 01 00 A1", Frames(4))

            ' Four-way: head 00 5A 53, relay 1, address 0, state, two zero bytes, sum.
            ClickItem(MenuItem(MenuItem(hb, "继电器类型"), "四路"))
            ClickItem(MenuItem(hb, "继电器0打开"))
            ' Sum again: 00 + 5A + 53 + 01 + 00 + 01 + 00 + 00 = AF.
            Assert.Equal("00 5A 53 01 00 01 00 00 AF", Frames(9))

            ' A good serial pulses the relay: on, then off after the delay set in the menu.
            ClickItem(MenuItem(MenuItem(hb, "继电器类型"), "一路"))
            AnswerInput("0.5")
            ClickItem(MenuItem(hb, "常开后延迟常闭时间"))
            Scan(Ctl(Of TextBox)(f, "txtscan2"), "SN001")
            Assert.Equal("A0 01 01 A2", Frames(4))
            Assert.Equal("A0 01 00 A1", Frames(4))
            ' Deletes the PrileRia settings stored for the form, so the relay type and delay
            ' chosen here do not reach later runs.
            DeleteSetting("PrileRia", "frmBillJXCEntryDTHB")

            ' A port that fails to open (its board unplugged) keeps its name and opens on a later click.
            spare.Dispose()
            ClickItem(MenuItem(ports, SparePort))
            Assert.False(MenuItem(ports, SparePort).Checked)
            Using spare2 As New Host.RelayBoard(SparePort)
                ClickItem(MenuItem(ports, SparePort))
                Assert.True(MenuItem(ports, SparePort).Checked)
                ' Switches back to RelayPort, whose log Frames reads, so the frame sent on closing
                ' can be seen.
                ClickItem(MenuItem(ports, RelayPort))
            End Using

            ' Closing the form switches the relay off.
            f.Close()
            Assert.Equal("A0 01 00 A1", Frames(4))
        End Using
    End Sub

    <Fact>
    Public Sub Order_without_a_sheet_gets_a_new_sheet_with_its_steps()
        env.oConn.ExecuteNonQuery("insert into t_submessage(FTypeID,FName) values(43,'返工流程')")
        env.oConn.ExecuteNonQuery("insert into icmrpentry(FInterID,FEntryID,FItemID,FUPC,FAuxQty) select FInterID,2,FItemID,'UPC2',4 from icmrpentry where FUPC='UPC1'")
        Dim f = OpenHB("UPC2")
        Dim billNo = CStr(Ctl(Of TextBox)(f, "txt_BillNoToGX").Tag)
        Assert.False(String.IsNullOrEmpty(billNo))
        Assert.Equal(billNo, CStr(env.oConn.ExecuteScalar("select FBillNo from icmakeflow where FUPC='UPC2'")))
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntry e join icmakeflow m on m.FInterID=e.FInterID where m.FUPC='UPC2' and e.FItemID=@p0", StepId))
        Assert.Equal(4, Val(Ctl(Of TextBox)(f, "textFQtyDD").Text))
    End Sub

    <Fact>
    Public Sub Serial_is_refused_when_less_than_one_piece_remains()
        ' FQtyTL=1 leaves room for one piece: SN001 is booked, while SN002 and the defective SN003
        ' are refused with a toast.
        env.oConn.ExecuteNonQuery("update icmakeflow set FQtyTL=1 where FInterID=@p0", sheetId)
        Dim f = OpenHB()
        Scan(Ctl(Of TextBox)(f, "txtscan2"), "SN001")
        Scan(Ctl(Of TextBox)(f, "txtscan2"), "SN002")
        Ctl(Of TextBox)(f, "txt_FQtyBLP3").Text = "SN003"
        Ctl(Of Button)(f, "Button1").PerformClick()
        Pump(50)
        Assert.Equal("SN001", CStr(env.oConn.ExecuteScalar("select group_concat(distinct FXLH) from t_gxtime where FXLH<>''")))
        Assert.Equal(1, Count("select count(*) from ICMakeFlowEntryMX where FInterID=@p0", sheetId))
        Assert.Contains("单据剩余可生产数量不足1,请检查", Toasts())
    End Sub

    <Fact>
    Public Sub Cancel_needs_right_224_and_for_a_plain_user_the_leaders_own_row()
        env.oConn.ExecuteNonQuery("insert into t_user(FName,FSystem) values('zhang',0)")
        env.CurrentUser = BFO.Tbl.T_User.Load(env.oConn, "zhang")
        ' No employee is named zhang, so the leader E01 and the order are scanned by hand.
        Dim f = OpenHB(Nothing)
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Scan(Ctl(Of TextBox)(f, "txt_BillNoToGX"), "UPC1")
        Dim box = Ctl(Of TextBox)(f, "txtscan")
        Radio(f, "RadioButton3") : Scan(box, "W01") : Scan(box, "E01")
        Dim vs = Grid(f, "vsContent")
        Dim cancel = Sub(row As Integer, rightsBox As Boolean)
                         Tick(vs, row)
                         AnswerDialog(Sub(dlg)
                                          ' Registered inside the first handler, so it answers the
                                          ' box that opens after the confirmation: the rights
                                          ' check's message.
                                          If rightsBox Then AnswerDialog(Sub(box2) box2.DialogResult = DialogResult.OK)
                                          dlg.DialogResult = DialogResult.Yes
                                      End Sub)
                         Ctl(Of Button)(f, "btn_delete").PerformClick()
                         Pump(300)
                     End Sub

        ' Without right 224 not even the own row (the rights check says so in a box).
        cancel(2, True)
        Assert.Equal("1", Actions("E01"))

        ' With the right: another worker's row is refused, the leader's own row cancelled.
        env.oConn.ExecuteNonQuery("insert into t_accesscontrol(FUserID,FApp,FFrm,FFunc) values(@p0,'SYERP','224','Delete')", env.CurrentUser.FUserID)
        cancel(1, False)
        Assert.Equal("1", Actions("W01"))
        cancel(2, False)
        Assert.Equal("", Actions("E01"))
    End Sub

    <Fact>
    Public Sub Completion_warns_of_a_short_run_only_under_36_seconds()
        Dim f = OpenHB()
        Dim box = Ctl(Of TextBox)(f, "txtscan")
        Radio(f, "RadioButton3") : Scan(box, "W01")
        ' An hour-long run completes without the warning; W02 below starts and completes at once,
        ' under 36 seconds, and gets it.
        env.oConn.ExecuteNonQuery("update t_gxtime set FActionTime=FActionTime - interval 1 hour")
        Radio(f, "RadioButton1") : Scan(box, "W01")
        Assert.Equal("1,3", Actions("W01"))
        Assert.DoesNotContain("实际工时低于36秒将不统计工时", Toasts())

        Radio(f, "RadioButton3") : Scan(box, "W02")
        Radio(f, "RadioButton1") : Scan(box, "W02")
        Assert.Contains("实际工时低于36秒将不统计工时", Toasts())
    End Sub

    <Fact>
    Public Sub Only_a_team_leader_signs_in_by_code_scan_or_picker()
        Dim duty = env.oConn.ExecuteScalar("select FInterID from t_submessage where FName='组长'")
        env.oConn.ExecuteNonQuery("update t_emp set FDuty=@p0 where FItemID=@p1", duty, AddEmp(env, "E02", "组长二", "GX01"))
        Dim f = OpenHB(Nothing)
        Dim code = Ctl(Of TextBox)(f, "txtEmpCode")
        Dim name = Ctl(Of Label)(f, "lbl_EmpName")

        Scan(code, "W01")
        ' A code whose employee is not a leader is refused: the box is emptied and the signed-in
        ' name stays.
        Assert.Contains("代码[W01]不是组长", Toasts())
        Assert.Equal("", code.Text)
        Assert.Equal("administrator", name.Text)

        AnswerDialog(Sub(dlg)
                         Dim g = CType(dlg, BFO.Common.FrmSelect).Grid
                         g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "E02").Cells(0)
                         dlg.DialogResult = DialogResult.OK
                     End Sub)
        ' F7 opens the employee picker; choosing E02's row signs in that second leader.
        PressKey(code, Keys.F7)
        Assert.Equal("组长二", name.Text)

        ' A new code scanned behind the current one in the box signs in the new one.
        Scan(code, "E02E01")
        Assert.Equal("E01", code.Text)
        Assert.Equal("administrator", name.Text)
    End Sub

End Class
