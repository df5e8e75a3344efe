' The scan form frmBillJXCEntryDTZT as PrileRia.Rpt28501 (and Rpt28001) opens it with no
' customer hook: open, employee, scan to start / pause / complete, filters, work-time status, and
' the rules these rest on.
Imports AxFPUSpreadADO

''' <summary>
''' Each test builds its own data through Setup, opens the scan form through Open, drives its
''' controls, and then checks t_gxtime, the detail and roll-up tables, the grid columns and the log
''' file. xUnit makes a new instance for each test, so the constructor and Dispose bracket every
''' single test.
''' </summary>
Public Class ZtScanTests
    Implements IDisposable

    ''' <summary>
    ''' One host environment per instance; every helper and query below goes through its oConn.
    ''' </summary>
    Private ReadOnly env As BFO.Env
    ''' <summary>
    ''' Messages the form reports that do not open a dialog are checked by reading this file (see
    ''' LogText), so it has a fixed name in the temp folder.
    ''' </summary>
    Private ReadOnly logPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "ZtScanTests.log")
    ''' <summary>
    ''' Captured before the constructor overwrites HOST_LOG so Dispose can put it back; if it was
    ''' unset this is Nothing, and setting Nothing removes the variable again.
    ''' </summary>
    Private ReadOnly oldLog As String = Environment.GetEnvironmentVariable("HOST_LOG")
    ''' <summary>
    ''' Item ids set by Setup and used where a test needs them in SQL, e.g. g10 in the
    ''' ICMakeFlowEntry roll-up query.
    ''' </summary>
    Private prod, g10, g20 As Integer

    Public Sub New()
        ' Removes the previous test's log so LogText only sees this test's messages; File.Delete
        ' does nothing if the file is missing.
        IO.File.Delete(logPath)
        ' Set before HostEnvironment runs, so the environment is created with this test's log path
        ' already in place.
        Environment.SetEnvironmentVariable("HOST_LOG", logPath)
        env = HostEnvironment()
        ' Runs on every new instance, before any Setup adds rows.
        Clean(env)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed first, while HOST_LOG still points at this test's file, and only then
        ' is the variable restored.
        CloseAll()
        Environment.SetEnvironmentVariable("HOST_LOG", oldLog)
    End Sub

#Region "setup"
    ''' <summary>Product P01, steps G10 切割 and G20 焊接, sheet MKFL0001 of 10 over both; E01 is the current user.</summary>
    Private Sub Setup(Optional machines As Boolean = True, Optional currentUserIsEmp As Boolean = True)
        ' With currentUserIsEmp the first employee takes the user name administrator, so Open
        ' fills txtEmpCode with E01; with False the employee box opens empty and scans are refused
        ' until a code is entered.
        prod = AddItem(env, "P01", "产品一")
        g10 = AddStep(env, "G10", "切割")
        g20 = AddStep(env, "G20", "焊接")
        ' E01 works both steps on J1 and J2, while E02 only has G10 and J2, which is why choosing
        ' E02 moves the machine combo to its second machine.
        AddEmp(env, "E01", If(currentUserIsEmp, "administrator", "张三"), "G10,G20", "J1,J2")
        AddEmp(env, "E02", "王五", "G10", "J2")
        ' With machines False the machines are never added and the machine combo stays hidden, yet
        ' starts still get J1 or J2 from the employee's own list.
        If machines Then
            AddMachine(env, "J1", "一号机")
            AddMachine(env, "J2", "二号机")
        End If
        ' Quantity 10 routed through G10 then G20; the first start scan records this 10 as its
        ' planned quantity FQtyJH.
        AddSheet(env, "MKFL0001", prod, 10, g10, g20)
    End Sub

    ''' <summary>
    ''' Resets the saved settings, shows the entry through the host, lets messages run, and returns
    ''' the newest open scan form.
    ''' </summary>
    Private Function Open(Optional entry As String = "PrileRia.Rpt28501") As Form
        ' The day span and the completion state are kept in the registry by the form that closed last.
        SaveSetting("PrileRia", "frmBillJXCEntryDTZT", "FDate1", "1")
        SaveSetting("PrileRia", "frmBillJXCEntryDTZT", "cmb_wgzt", "0")
        ' The menu checks (查看上工序完工 ...) likewise, in the CtlSetting file.
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BFO", "CtlSetting", "PrileRia.frmBillJXCEntryDTZT.txt"))
        Host.HostEnv.CreateEntry(entry).Show(env)
        ' Gives the form's load work time to finish before the caller reads any control.
        Pump(200)
        ' Last picks the most recently opened instance if more than one scan form is open.
        Return Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTZT")
    End Function

    ''' <summary>
    ''' Looks up the loaded PrileRia assembly by name and sets the static RightIsCompat field by
    ''' reflection, whether public or not; if the assembly is not loaded yet it does nothing.
    ''' </summary>
    Private Shared Sub SetCompat(value As Boolean)
        Dim asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName.Name = "PrileRia")
        If asm Is Nothing Then Return
        asm.GetType("PrileRia.MdlMain").GetField("RightIsCompat", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).SetValue(Nothing, value)
    End Sub

    ''' <summary>Time passes: every scan so far moves back by the given seconds.</summary>
    Private Sub Elapse(seconds As Integer)
        ' Every row moves back by the same amount, so gaps between earlier rows stay as they were
        ' and only the gap before the next scan grows. Example: start, Elapse(3600), complete
        ' gives one hour between the two rows.
        env.oConn.ExecuteNonQuery("update t_gxtime set FActionTime=DATE_SUB(FActionTime, INTERVAL @p0 SECOND)", seconds)
    End Sub

    Private Function Q(sql As String, ParamArray args As Object()) As Object
        Return env.oConn.ExecuteScalar(sql, args)
    End Function

    ''' <summary>
    ''' Only used for counts and other whole-number results.
    ''' </summary>
    Private Function N(sql As String, ParamArray args As Object()) As Integer
        Return CInt(Q(sql, args))
    End Function

    Private Function Rows(sql As String) As DataRowCollection
        Return env.oConn.ExecuteTable(sql).Rows
    End Function

    Private Function LogText() As String
        ' Empty text when nothing has been logged since the constructor, or since a test deleted
        ' the file.
        Return If(IO.File.Exists(logPath), IO.File.ReadAllText(logPath), "")
    End Function

    ''' <summary>
    ''' Reads one named column of a spread grid, from row 1 to DataRowCnt; an empty list means the
    ''' grid shows no data rows.
    ''' </summary>
    Private Shared Function GridCol(f As Form, grid As String, fld As String) As List(Of String)
        Dim vs = Ctl(Of AxfpSpread)(f, grid)
        Dim list As New List(Of String)
        For r = 1 To vs.DataRowCnt
            list.Add(vs.Txt(fld, r))
        Next
        Return list
    End Function

    ''' <summary>Scans text into a scan box; returns the text of the result dialog that opened (closed at once), or Nothing.</summary>
    Private Shared Function ScanAndRead(f As Form, box As String, text As String) As String
        ' A WinForms timer ticks on the UI thread even while a modal dialog runs its own loop, so
        ' it can find a new modal form, read all its text boxes joined by spaces, and close it.
        ' Nothing returned means the scan opened no dialog.
        Dim shown As String = Nothing
        ' Forms already open before the scan are excluded, so only a dialog raised by this scan is
        ' read.
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal AndAlso Not before.Contains(x))
                               If dlg IsNot Nothing Then
                                   shown = String.Join(" ", AllControls(dlg).OfType(Of TextBox).Select(Function(x) x.Text))
                                   dlg.Close()
                               End If
                           End Sub
        t.Start()
        Scan(Ctl(Of TextBox)(f, box), text)
        ' Stopped as soon as Scan returns, so the timer cannot close a dialog that a later step
        ' opens.
        t.Stop()
        t.Dispose()
        Return shown
    End Function


    Private Shared Sub PickStep(f As Form, index As Integer)
        ' Index -1 clears the step, which the no-step test relies on.
        Ctl(Of ComboBox)(f, "cmb_gx").SelectedIndex = index
        Pump(20)
    End Sub

    ''' <summary>A t_gxtime row as another program (or an earlier day) left it.</summary>
    Private Sub AddTime(bill As String, emp As String, gx As String, action As Integer, Optional minutesAgo As Integer = 5,
                        Optional fidwg As Integer = 0, Optional ffptype As Integer = 0)
        ' Inserted rows always use machine J1 and FIsLast 1. FFPTime is only filled when ffptype
        ' is 1, and then equals FActionTime. In these tests a start scan writes action 1, a pause
        ' 2 and a completion 3.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FFPType,FFPTime) " &
                                  "values(@p0,@p1,@p2,'J1',@p3,DATE_SUB(NOW(), INTERVAL @p4 MINUTE),1,@p5,@p6,IF(@p6=1,DATE_SUB(NOW(), INTERVAL @p4 MINUTE),NULL))",
                                  bill, emp, gx, action, minutesAgo, fidwg, ffptype)
    End Sub
#End Region

#Region "tests"
    <Fact>
    Public Sub Rpt28501_opens_with_the_users_employee_lists_and_grids()
        Setup()
        ' A start row with ffptype 1 for G10 and a completion row for G20 with FIDWG 7; the first
        ' appears in the start grid and the second in the complete grid once G20 is picked.
        AddTime("MKFL0001", "E01", "G10", 1, ffptype:=1)
        AddTime("MKFL0001", "E01", "G20", 3, fidwg:=7)
        Dim f = Open()
        Assert.StartsWith("工序扫码过程表（计时）", f.Text)
        Assert.Equal(Date.Today, Ctl(Of DateTimePicker)(f, "FDate2").Value.Date)
        Assert.Equal("E01", Ctl(Of TextBox)(f, "txtEmpCode").Text)
        Assert.Equal("administrator", Ctl(Of Label)(f, "lbl_EmpName").Text)
        ' The step combo lists E01's steps by name, in the order they were set up.
        Assert.Equal({"切割", "焊接"}, Ctl(Of ComboBox)(f, "cmb_gx").Items.Cast(Of Object).Select(Function(i) i.ToString))
        ' The machine combo opens on E01's first machine, J1.
        Assert.Equal("一号机", Ctl(Of ComboBox)(f, "cmb_jt").Text)
        Assert.Equal({"G10"}, GridCol(f, "vsContent", "FGXCode"))
        ' Picking a step reloads the complete grid for it (cmb_gx → cmbgxChanged).
        PickStep(f, 1)
        Assert.Equal("焊接", Ctl(Of Label)(f, "lbl_FGXName").Text)
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent3", "FBillNo"))
    End Sub

    <Fact>
    Public Sub Employee_by_Enter_and_by_picker_refills_the_combos()
        Setup()
        Dim f = Open()
        Dim emp = Ctl(Of TextBox)(f, "txtEmpCode")
        ' Typing both codes in one go leaves only the last one, E02, and reloads its name and
        ' machine.
        Scan(emp, "E01E02")
        Assert.Equal("E02", emp.Text)
        Assert.Equal("王五", Ctl(Of Label)(f, "lbl_EmpName").Text)
        Assert.Equal("二号机", Ctl(Of ComboBox)(f, "cmb_jt").Text)
        ' An unknown code writes a not-found message into the name label rather than clearing it.
        Scan(emp, "E09")
        Assert.Equal("职员代码[E09]不存在", Ctl(Of Label)(f, "lbl_EmpName").Text)
        ' The answer is registered before F7, because the picker is modal and would block the key
        ' press until closed.
        AnswerDialog(Sub(dlg)
                         Dim grid = Ctl(Of DataGridView)(dlg, "grid")
                         grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "E01").Cells(0)
                         Ctl(Of Button)(dlg, "btnOK").PerformClick()
                     End Sub)
        PressKey(emp, Keys.F7)
        Assert.Equal("E01", emp.Text)
        Assert.Equal("administrator", Ctl(Of Label)(f, "lbl_EmpName").Text)
        ' Choosing E01 again brings the machine back to its first machine, J1.
        Assert.Equal("一号机", Ctl(Of ComboBox)(f, "cmb_jt").Text)
    End Sub

    <Fact>
    Public Sub Leader_batch_mode_needs_authorisation_and_lists_the_linked_employees()
        Setup()
        ' Links E01 as leader of E02, which makes the batch checkbox visible.
        env.oConn.ExecuteNonQuery("insert into t_EmpLink(FEmpIDGL,FEmpID) select a.FItemID,b.FItemID from t_emp a, t_emp b where a.FNumber='E01' and b.FNumber='E02'")
        AddTime("MKFL0001", "E02", "G10", 1, ffptype:=1)
        Dim f = Open()
        Dim chk = Ctl(Of CheckBox)(f, "chk_rightBatch")
        Assert.True(chk.Visible)
        ' The start grid is empty even though E02 has a start, because without batch mode only the
        ' current employee's rows are listed.
        Assert.Empty(GridCol(f, "vsContent", "FBillNo"))
        ' Cancelling the authorisation dialog turns the checkbox back off.
        AnswerDialog(Sub(dlg) Ctl(Of Button)(dlg, "btnCancel").PerformClick())
        chk.Checked = True
        Pump(50)
        Assert.False(chk.Checked)
        ' Authorising as administrator keeps the box checked and lists the linked employee's
        ' start.
        AnswerDialog(Sub(dlg)
                         Ctl(Of TextBox)(dlg, "txtUser").Text = "administrator"
                         Ctl(Of Button)(dlg, "btnOK").PerformClick()
                     End Sub)
        chk.Checked = True
        Pump(50)
        Assert.True(chk.Checked)
        Assert.Equal({"E02"}, GridCol(f, "vsContent", "FEmpCode"))
    End Sub

    <Fact>
    Public Sub Scan_in_txtscan_starts_the_step()
        Setup()
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        ' FQtyJH is cast to signed so the planned quantity reads as "10" rather than a decimal.
        Dim r = Rows("select FAction,FEmpCode,FGXCode,FJTNumber,FIsLast,FIDWG,cast(FQtyJH as signed) from t_gxtime")
        Assert.Equal(1, r.Count)
        ' The planned quantity of the first step is what is left of the sheet's entry.
        Assert.Equal({"1", "E01", "G10", "J1", "1", "0", "10"}, r(0).ItemArray.Select(Function(x) CStr(x)))
        Assert.Equal("切割", Ctl(Of Label)(f, "lbl_FGXName").Text)
        ' The scan box is cleared so the next scan starts from empty text.
        Assert.Equal("", Ctl(Of TextBox)(f, "txtscan").Text)
        ' The 派工 view of the start grid lists the scanned (unplanned) starts.
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(20)
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent", "FBillNo"))
    End Sub

    <Fact>
    Public Sub Scan_in_txtscan2_pauses_the_started_step()
        Setup()
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Elapse(60)
        Dim box = Ctl(Of TextBox)(f, "txtscan2")
        ' OnEnter and OnLeave are called directly because the test has no real focus changes; the
        ' box is highlighted only while entered.
        CallMethod(box, "OnEnter", EventArgs.Empty)
        Assert.Equal(SystemColors.Info, box.BackColor)
        Scan(box, "MKFL0001")
        CallMethod(box, "OnLeave", EventArgs.Empty)
        Assert.Equal(SystemColors.Window, box.BackColor)
        ' Only the latest row of a sheet and step carries FIsLast 1: the start drops to 0 when the
        ' pause is written.
        Assert.Equal("1:0,2:1", String.Join(",", Rows("select FAction,FIsLast from t_gxtime order by FID").Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1))))
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent2", "FBillNo"))
        Assert.Equal("切割", Ctl(Of Label)(f, "lbl_FGXName2").Text)
    End Sub

    <Fact>
    Public Sub Scan_in_txtscan3_completes_with_detail_and_rollup()
        Setup()
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        ' One hour between start and completion gives FHourSJ 1 in the detail row.
        Elapse(3600)
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL0001")
        Dim mx = Rows("select FID,FItemIDNumber,FQtyLP,FHourSJ,FEntryText1,FEntryText2 from ICMakeFlowEntryMX")
        Assert.Equal(1, mx.Count)
        ' The detail row takes the step code, the full quantity 10, the hours, the machine and the
        ' user name.
        Assert.Equal("G10|10|1|J1|administrator", String.Format("{0}|{1:0.##}|{2:0.##}|{3}|{4}", mx(0)("FItemIDNumber"), mx(0)("FQtyLP"), mx(0)("FHourSJ"), mx(0)("FEntryText1"), mx(0)("FEntryText2")))
        ' Both the start and the completion row are tied to the new detail row through FIDWG.
        Assert.Equal(2, N("select count(*) from t_gxtime where FIDWG=@p0", mx(0)("FID")))
        ' The completed quantity rolls up into the sheet's G10 entry as FQtyLP 10.
        Assert.Equal(10.0, CDbl(Q("select FQtyLP from ICMakeFlowEntry where FItemID=@p0", g10)))
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent3", "FBillNo"))
    End Sub

    <Fact>
    Public Sub Completing_the_configured_step_makes_the_stock_in_bill()
        Setup()
        ' G20 is set as the step whose completion makes a stock-in bill, and the whole sheet is
        ' marked as finished.
        env.oDictSysICProp("FGXSMOpenGXRKSGX") = "G20"
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FQtyWG=10")
        Dim f = Open()
        PickStep(f, 1)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Elapse(60)
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL0001")
        Assert.Equal(1, N("select count(*) from ICStockBill where FTranType=2"))
        ' The new bill is also shown in an open bill list form.
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("单据列表 2"))
    End Sub

    <Fact>
    Public Sub Completion_state_manager_and_dates_filter_the_grids()
        Setup()
        ' A second sheet of 5 that only has G10.
        AddSheet(env, "MKFL0002", prod, 5, g10)
        ' Department D1 gets E02 as manager, and only MKFL0002's entries are placed in it, so
        ' picking that manager leaves only MKFL0002.
        env.oConn.ExecuteNonQuery("insert into t_Department(FNumber,FName,FManager) select 'D1','一车间',FItemID from t_emp where FNumber='E02'")
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FDeptName='一车间' where FInterID=(select FInterID from ICMakeFlow where FBillNo='MKFL0002')")
        ' Two completions today (MKFL0001 with FIDWG 9, MKFL0002 with FIDWG 0) and one G20
        ' completion five days back with FIDWG 8.
        AddTime("MKFL0001", "E01", "G10", 3, fidwg:=9)
        AddTime("MKFL0002", "E01", "G10", 3)
        AddTime("MKFL0001", "E01", "G20", 3, minutesAgo:=60 * 24 * 5, fidwg:=8)
        Dim f = Open()
        PickStep(f, 0)
        ' The G20 row is outside the one-day span, so only today's two rows show.
        Assert.Equal({"MKFL0001", "MKFL0002"}, GridCol(f, "vsContent3", "FBillNo"))
        Dim wgzt = Ctl(Of ComboBox)(f, "cmb_wgzt")
        ' State 1 keeps the row with a detail link (FIDWG 9); state 2 keeps the one without (FIDWG
        ' 0).
        wgzt.SelectedIndex = 1
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent3", "FBillNo"))
        wgzt.SelectedIndex = 2
        Assert.Equal({"MKFL0002"}, GridCol(f, "vsContent3", "FBillNo"))
        wgzt.SelectedIndex = 0
        Dim mgr = Ctl(Of ComboBox)(f, "cmbDeptMangers")
        mgr.SelectedIndex = 1
        Assert.Equal({"MKFL0002"}, GridCol(f, "vsContent3", "FBillNo"))
        mgr.SelectedIndex = 0
        ' Moving the start date six days back lets the five-day-old G20 row in; under state 1 both
        ' linked rows of MKFL0001 show.
        Ctl(Of DateTimePicker)(f, "FDate1").Value = Date.Today.AddDays(-6)
        wgzt.SelectedIndex = 1
        Assert.Equal({"G20", "G10"}, GridCol(f, "vsContent3", "FGXCode"))
    End Sub

    <Fact>
    Public Sub Keyword_and_refresh_reload_the_start_grid()
        Setup()
        AddSheet(env, "MKFL0002", prod, 5, g10)
        AddTime("MKFL0001", "E01", "G10", 1, ffptype:=1)
        Dim f = Open()
        ' Added after open, so it is not listed until the refresh.
        AddTime("MKFL0002", "E01", "G10", 1, ffptype:=1)
        Assert.Equal({"MKFL0001"}, GridCol(f, "vsContent", "FBillNo"))
        ClickTool(f, "mnurefresh")
        Assert.Equal({"MKFL0001", "MKFL0002"}, GridCol(f, "vsContent", "FBillNo"))
        ' The keyword matches part of the bill number, here leaving only MKFL0002.
        Scan(Ctl(Of TextBox)(f, "txtss"), "0002")
        Assert.Equal({"MKFL0002"}, GridCol(f, "vsContent", "FBillNo"))
    End Sub

    <Fact>
    Public Sub Step_display_modes_filter_the_complete_grid()
        Setup()
        ' E01 has completions on both steps and E02 one on G10; the default view lists only the
        ' current employee's, G10 and G20.
        AddTime("MKFL0001", "E01", "G10", 3, fidwg:=9)
        AddTime("MKFL0001", "E01", "G20", 3, fidwg:=8)
        AddTime("MKFL0001", "E02", "G10", 3, fidwg:=7)
        Dim f = Open()
        PickStep(f, 1)
        Assert.Equal({"G10", "G20"}, GridCol(f, "vsContent3", "FGXCode"))
        ' This mode limits the list to the picked step, G20.
        Ctl(Of RadioButton)(f, "rdo_nowGx").Checked = True
        Pump(20)
        Assert.Equal({"G20"}, GridCol(f, "vsContent3", "FGXCode"))
        ' 仅待启动上个工序: offered once 查看上工序完工 is checked; lists the previous step's
        ' completions by anyone. Unchecked again, it lists only those.
        ClickTool(f, "mnuNextGXShowPrevCompleted")
        Ctl(Of RadioButton)(f, "rdo_prevGx").Checked = True
        Pump(20)
        Assert.Equal({"E01", "E01", "E02"}, GridCol(f, "vsContent3", "FEmpCode"))
        ClickTool(f, "mnuNextGXShowPrevCompleted")
        ' Picking G10 then G20 again reloads the grid under the now unchecked menu.
        PickStep(f, 0)
        PickStep(f, 1)
        Assert.Equal({"E01", "E02"}, GridCol(f, "vsContent3", "FEmpCode"))
        ' The first step has no previous step: nothing to list, and no "in ()".
        PickStep(f, 0)
        Assert.Empty(GridCol(f, "vsContent3", "FEmpCode"))
        Ctl(Of RadioButton)(f, "rdo_allGx").Checked = True
        Pump(20)
        Assert.Equal({"G10", "G20"}, GridCol(f, "vsContent3", "FGXCode"))
    End Sub

    <Fact>
    Public Sub Work_time_status_and_the_closing_time_pause()
        Setup()
        Dim now = Date.Now
        ' Start two hours ago and end in two hours, with the same time on both sides of the bar,
        ' so both the day and the night mode are in working time.
        env.oDictSysICProp("FCJYGDoGXStart") = now.AddHours(-2).ToString("H:mm") & "|" & now.AddHours(-2).ToString("H:mm")
        env.oDictSysICProp("FCJYGDoGXEnd") = now.AddHours(2).ToString("H:mm") & "|" & now.AddHours(2).ToString("H:mm")
        env.oDictSysICProp("FCJYGGXEndAutoPause") = "1|1"
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Dim timer = DirectCast(Member(f, "Timer_pause"), Timer)
        ' The pause timer is running once a step has been started.
        Assert.True(timer.Enabled)
        ' The tick is called directly so the status label updates without waiting for the timer.
        CallMethod(f, "Timer_pause_Tick", timer, EventArgs.Empty)
        Assert.Equal("白班正班", Ctl(Of Label)(f, "lbl_workTime").Text)
        CallMethod(Ctl(Of PictureBox)(f, "PictureBox_time"), "OnClick", EventArgs.Empty)
        Assert.Contains("现在是正班时间", LogText())
        Ctl(Of RadioButton)(f, "radioBtn_timeMode_night").Checked = True
        Pump(20)
        Assert.Equal("夜班正班", Ctl(Of Label)(f, "lbl_workTime").Text)
        Ctl(Of RadioButton)(f, "radioBtn_timeMode_day").Checked = True
        Pump(20)
        ' F2 shows the last list SQL.
        Dim shown As String = Nothing
        AnswerDialog(Sub(dlg)
                         shown = String.Join(" ", AllControls(dlg).OfType(Of TextBox).Select(Function(x) x.Text))
                         dlg.Close()
                     End Sub)
        ' The dialog handler is registered before F2, since the SQL dialog is modal.
        CallMethod(f, "OnKeyDown", New KeyEventArgs(Keys.F2))
        Assert.Contains("from t_gxtime t1", shown)
        ' The shift ends at the next whole minute: the timer's check at the end sees closing time,
        ' its toast announces the batch pause, and the pause follows.
        Dim t = Date.Now.AddSeconds(3)
        ' The end is the next whole minute after now plus 3 seconds. Example: now 10:15:58, t
        ' 10:16:01, endAt 10:17:00; the end is always more than 3 s and at most about 63 s away.
        Dim endAt = t.Date.AddHours(t.Hour).AddMinutes(t.Minute + 1)
        env.oDictSysICProp("FCJYGDoGXEnd") = endAt.ToString("H:mm") & "|" & endAt.ToString("H:mm")
        CallMethod(f, "Timer_pause_Tick", timer, EventArgs.Empty)
        ' Pumps messages until the label shows closing time, giving up five seconds after the end.
        Do While Ctl(Of Label)(f, "lbl_workTime").Text <> "下班时间" AndAlso Date.Now < endAt.AddSeconds(5)
            Pump(200)
        Loop
        Assert.Equal("下班时间", Ctl(Of Label)(f, "lbl_workTime").Text)
        ' On a Sunday no batch pause is expected: no log text, no pause row and an empty pause
        ' grid.
        Dim sunday = Date.Now.DayOfWeek = DayOfWeek.Sunday
        Assert.Equal(Not sunday, LogText().Contains("将批量暂停未完工的工序"))
        Assert.Equal(If(sunday, 0, 1), N("select count(*) from t_gxtime where FAction=2 and FIsLast=1"))
        Assert.Equal(If(sunday, 0, 1), GridCol(f, "vsContent2", "FBillNo").Count)
    End Sub
#End Region

#Region "rules"
    <Fact>
    Public Sub Scan_forms_sheet_step_machine_and_serial_number()
        Setup()
        AddSheet(env, "MKFL0002", prod, 5, g10, g20)
        ' Ties serial number SN-001 to MKFL0002 through a lot row with FTranType 99.
        env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FTranType,FTxt2) select FInterID,99,'SN-001' from ICMakeFlow where FBillNo='MKFL0002'")
        Dim f = Open()
        PickStep(f, 0)
        ' A scan of sheet/step/machine overrides both the picked step and the employee's machine.
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001/G20/J2")
        ' A serial number resolves to its sheet and then uses the picked step G10 and machine J1.
        Scan(Ctl(Of TextBox)(f, "txtscan"), "SN-001")
        Assert.Equal("MKFL0001:G20:J2,MKFL0002:G10:J1",
                     String.Join(",", Rows("select FBillNo,FGXCode,FJTNumber from t_gxtime order by FID").Cast(Of DataRow).Select(Function(x) String.Join(":", x.ItemArray))))
    End Sub

    <Fact>
    Public Sub A_scan_with_no_step_chosen_takes_the_employees_step_or_asks()
        Setup()
        AddEmp(env, "E03", "赵六", "G20", "J1")
        Dim f = Open()
        ' The employee's first step is chosen at open; with none chosen the scan asks.
        Assert.Equal("切割", Ctl(Of ComboBox)(f, "cmb_gx").Text)
        ' Clearing the step makes the next scan ask for one; the answer picks G20 for E01.
        PickStep(f, -1)
        AnswerDialog(Sub(dlg)
                         Dim grid = Ctl(Of DataGridView)(dlg, "grid")
                         grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "G20").Cells(0)
                         Ctl(Of Button)(dlg, "btnOK").PerformClick()
                     End Sub)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        ' E03 has only G20, so its scan takes that step without asking.
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E03")
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Assert.Equal("E01:G20,E03:G20", String.Join(",", Rows("select FEmpCode,FGXCode from t_gxtime order by FID").Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1))))
    End Sub

    <Fact>
    Public Sub Scan_refusals_before_the_state_check_write_nothing()
        ' No employee matches the current user, so the employee box stays empty.
        Setup(currentUserIsEmp:=False)
        AddSheet(env, "MKFL0003", prod, 5, g10)
        AddEmp(env, "E03", "赵六")
        Dim f = Open()
        Assert.Equal("", Ctl(Of TextBox)(f, "txtEmpCode").Text)
        ' Without an employee the scan opens no dialog and only logs its message.
        Assert.Null(ScanAndRead(f, "txtscan", "MKFL0001"))
        Assert.Contains("请先输入职员代码.", LogText())
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        PickStep(f, 1)
        ' A code without the sheet prefix is refused the same way.
        Assert.Null(ScanAndRead(f, "txtscan", "XYZ-9"))
        Assert.Contains("请输入由MKFL开头的工序流程单号", LogText())
        ' Missing sheets and sheets without the picked step are refused in a dialog instead.
        Assert.Contains("当前流程单 MKFL9999 无 G20 工序", ScanAndRead(f, "txtscan", "MKFL9999"))
        Assert.Contains("当前流程单 MKFL0003 无 G20 工序", ScanAndRead(f, "txtscan", "MKFL0003"))
        ' An employee with no steps does not take the step picked for the one before.
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E03")
        Assert.Null(ScanAndRead(f, "txtscan", "MKFL0001"))
        Assert.Contains("未找到可以的工序，请先为职员配置默认工序代码或直接指定", LogText())
        ' None of the refusals wrote a t_gxtime row.
        Assert.Equal(0, N("select count(*) from t_gxtime"))
    End Sub

    <Fact>
    Public Sub CheckPrevUncompleted_allows_start_pause_complete_in_order_only()
        Setup()
        Dim f = Open()
        PickStep(f, 0)
        ' Nothing open: a plain pause scan finds no step; one that names the step is refused.
        Assert.Null(ScanAndRead(f, "txtscan2", "MKFL0001"))
        Assert.Contains("未找到可以的工序", LogText())
        ' Naming the step in the scan gets a dialog saying it is not started or already complete.
        Assert.Contains("未启动或已经完工", ScanAndRead(f, "txtscan3", "MKFL0001/G10"))
        Assert.Null(ScanAndRead(f, "txtscan", "MKFL0001"))
        Elapse(60)
        ' A second start while started is refused, as is a second pause while paused, and
        ' completion while paused.
        Assert.Contains("已经启动", ScanAndRead(f, "txtscan", "MKFL0001"))
        Assert.Null(ScanAndRead(f, "txtscan2", "MKFL0001"))
        Elapse(60)
        Assert.Contains("已经暂停", ScanAndRead(f, "txtscan2", "MKFL0001"))
        Assert.Contains("是暂停状态，不能完工", ScanAndRead(f, "txtscan3", "MKFL0001"))
        Assert.Null(ScanAndRead(f, "txtscan", "MKFL0001"))
        Elapse(60)
        Assert.Null(ScanAndRead(f, "txtscan3", "MKFL0001"))
        Elapse(60)
        ' Only the accepted scans wrote rows: start, pause, start, complete.
        Assert.Equal("1,2,1,3", String.Join(",", Rows("select FAction from t_gxtime order by FID").Cast(Of DataRow).Select(Function(x) x(0))))
        ' After the completion the step may start again.
        Assert.Null(ScanAndRead(f, "txtscan", "MKFL0001"))
        ' The fifth row is the new start after the completion.
        Assert.Equal(5, N("select count(*) from t_gxtime"))
    End Sub

    <Fact>
    Public Sub CountGxHour_pairs_each_start_with_the_next_pause_or_completion()
        Setup()
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Elapse(3600)
        Scan(Ctl(Of TextBox)(f, "txtscan2"), "MKFL0001")
        Elapse(7200)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Elapse(1800)
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL0001")
        ' Only the start-to-stop pairs count: 1 h to the pause plus 0.5 h to the completion is
        ' 1.5; the 2 h between pause and restart is left out.
        Assert.Equal(1.5, CDbl(Q("select FHourSJ from ICMakeFlowEntryMX")))
    End Sub

    <Fact>
    Public Sub Under_36_seconds_a_completion_warns_of_zero_hours()
        Setup()
        AddSheet(env, "MKFL0002", prod, 5, g10)
        Dim f = Open()
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        ' 34 s is under the limit, so a warning is logged and zero hours are stored.
        Elapse(34)
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL0001")
        Assert.Contains("实际工时低于36秒将不统计工时", LogText())
        Assert.Equal(0.0, CDbl(Q("select FHourSJ from ICMakeFlowEntryMX")))
        ' The log is deleted so the second completion is checked on its own.
        IO.File.Delete(logPath)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0002")
        Elapse(36)
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL0002")
        Assert.DoesNotContain("实际工时低于36秒", LogText())
        ' 36 s is 36/3600 = 0.01 h, just at the limit, so the hours are stored with no warning.
        Assert.Equal(0.01, CDbl(Q("select FHourSJ from ICMakeFlowEntryMX order by FID desc limit 1")))
    End Sub

    <Fact>
    Public Sub Check_Emp_Next_FJTNumber_starts_on_the_employees_first_idle_machine()
        Setup(machines:=False)
        AddSheet(env, "MKFL0002", prod, 5, g10)
        AddSheet(env, "MKFL0003", prod, 5, g10)
        Dim f = Open()
        ' With no machines set up, the machine combo is hidden.
        Assert.False(Ctl(Of ComboBox)(f, "cmb_jt").Visible)
        PickStep(f, 0)
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0001")
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0002")
        Scan(Ctl(Of TextBox)(f, "txtscan"), "MKFL0003")
        ' The first two starts take E01's idle J1 then J2; with both busy, the third goes back to
        ' J1.
        Assert.Equal("J1,J2,J1", String.Join(",", Rows("select FJTNumber from t_gxtime order by FID").Cast(Of DataRow).Select(Function(x) x(0))))
    End Sub

    <Fact>
    Public Sub GetCompat_FClassTypeID_gives_the_old_code_under_Rpt28001()
        Setup()
        ' Opened through Rpt28001, the print-setting dialog uses the 28001 code.
        Dim f = Open("PrileRia.Rpt28001")
        ClickTool(f, "mnunoteset")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("套打设置 28001/28001"))
        f.Close()
        ' RightIsCompat is switched off before reopening through the default Rpt28501 entry, which
        ' then uses the 28501 code.
        SetCompat(False)
        f = Open()
        ClickTool(f, "mnunoteset")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("套打设置 28501/28501"))
    End Sub
#End Region

End Class
