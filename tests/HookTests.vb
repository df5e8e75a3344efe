' Customer hooks: the scan form opened by the host with a customer selected
' (the host's extension answers TOPExSubFunc = PrileRia.App_<customer>), driven by scans and clicks.
Public Class HookTests
    Implements IDisposable

    Private env As BFO.Env
    Private ReadOnly seen As New List(Of String)
    ''' <summary>
    ''' Every timer that AnswerNext or a test starts is kept here, so that Dispose can stop any
    ''' answer that never found its dialog before it reaches the next test's forms.
    ''' </summary>
    Private ReadOnly timers As New List(Of Timer)

    ''' <summary>
    ''' xUnit makes a fresh instance for each test and disposes it afterwards. The timers are
    ''' disposed before CloseAll, so a pending tick cannot act on a form that is closing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In timers
            t.Dispose()
        Next
        CloseAll()
    End Sub

    ''' <summary>The host's environment for the customer, with employee E01 (its steps and machines).</summary>
    Private Sub Init(customer As String, steps As String, Optional machines As String = "")
        ' Init must run before any query helper, since Count, Value and Sheet all use env.
        env = HostEnvironment(customer)
        ' Clean runs before E01 is added, so each test starts from the host's emptied tables.
        Clean(env)
        AddEmp(env, "E01", "张三", steps, machines)
        ' The machine list is comma-separated. The default "" splits into one empty element, which
        ' the filter drops, so no machine is added; "JT1,JT2" adds two.
        For Each m In machines.Split(","c).Where(Function(x) x <> "")
            AddMachine(env, m, "机台" & m)
        Next
    End Sub

    ''' <summary>Opens the scan form as the host does and makes E01 the current employee.</summary>
    Private Function Open() As Form
        ' The entry is created and shown the way the host does it. Pump(200) lets the form load
        ' before OpenForms is searched, and Last takes the last form of that type in the
        ' collection.
        Host.HostEnv.CreateEntry("PrileRia.Rpt28501").Show(env)
        Pump(200)
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTZT")
        ' Scanning E01 sets the current employee. Tests whose employee scan raises a password
        ' prompt open the form themselves instead of using Open.
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Return f
    End Function

    Private Sub SelectStep(f As Form, name As String)
        Dim c = Ctl(Of ComboBox)(f, "cmb_gx")
        ' The item whose Label member equals the name is selected. When no item matches, FindIndex
        ' gives -1, which clears the selection. Pump(20) lets the form's change handlers run.
        c.SelectedIndex = c.Items.Cast(Of Object).ToList.FindIndex(Function(i) CStr(Member(i, "Label")) = name)
        Pump(20)
    End Sub

    ''' <summary>Scans a sheet in a scan box (txtscan start, txtscan2 pause, txtscan3 complete) with the step selected.</summary>
    Private Sub ScanAt(f As Form, box As String, stepName As String, bill As String)
        ' The step is selected before the bill is scanned, so the scan is handled under that step.
        SelectStep(f, stepName)
        Scan(Ctl(Of TextBox)(f, box), bill)
    End Sub

    ''' <summary>
    ''' As Ui.AnswerDialog (acts on the next modal dialog), keeping the timer so that an answer a
    ''' test did not need (no dialog came) is dropped in Dispose and cannot answer another test.
    ''' </summary>
    Private Sub AnswerNext(act As Action(Of Form))
        ' The timer polls every 200 ms on the UI thread, so it keeps ticking inside the modal
        ' dialog's message loop. The snapshot is taken when AnswerNext is called, so it must be
        ' called before the action that opens the dialog.
        Dim t As New Timer With {.Interval = 200}
        timers.Add(t)
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        AddHandler t.Tick, Sub()
                               ' A dialog counts only if it is modal and was not open at the
                               ' snapshot. This keeps the form that was already showing, such as
                               ' an outer dialog, from being taken.
                               Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal AndAlso Not before.Contains(x))
                               If dlg IsNot Nothing Then
                                   ' The timer is stopped before act runs, so act runs once even
                                   ' if it opens further modal forms.
                                   t.Stop()
                                   act(dlg)
                               End If
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Answers the next modal dialog (message box) with the button whose text contains one of the words; records its text.</summary>
    Private Sub Answer(ParamArray words As String())
        AnswerNext(Sub(d)
                         ' The dialog is recorded as "caption: texts". Tests match on both parts;
                         ' for example, the LJ test checks that every entry starts with "CNC入库: ".
                         seen.Add(d.Text & ": " & DialogText(d))
                         ' The first button, in control order, whose text contains any of the
                         ' words is chosen, whatever order the words are given in. The ampersand
                         ' is removed because it only marks the mnemonic. Passing "OK", "确定", "否"
                         ' therefore covers both an OK box and a yes/no box.
                         Dim b = AllControls(d).OfType(Of Button)().FirstOrDefault(Function(x) words.Any(Function(w) x.Text.Replace("&", "").IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0))
                         ' When no button matches, the dialog is closed, so a test never hangs on
                         ' an unexpected box.
                         If b IsNot Nothing Then b.PerformClick() Else d.Close()
                     End Sub)
    End Sub

    ''' <summary>A dialog's texts: its controls' and (a message box draws its message) its own string fields.</summary>
    Private Shared Function DialogText(d As Form) As String
        ' A message box draws its message rather than holding it in a control, so its non-public
        ' string fields are read as well. Null fields join as empty text.
        Dim fields = d.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(d)))
        Return String.Join(" ", AllControls(d).Select(Function(c) c.Text).Concat(fields))
    End Function

    ''' <summary>Answers an InputBox with text and OK.</summary>
    Private Sub AnswerInput(text As String)
        AnswerNext(Sub(d)
                         seen.Add(d.Text)
                         ' The first text box receives the answer, then the first button whose
                         ' text contains OK or 确定 confirms it.
                         AllControls(d).OfType(Of TextBox)().First().Text = text
                         AllControls(d).OfType(Of Button)().First(Function(x) x.Text.Replace("&", "").IndexOf("OK", StringComparison.OrdinalIgnoreCase) >= 0 OrElse x.Text.Contains("确定")).PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Answers the next pick list of transfer orders with its first row; listed gets each row's step/transfer order.</summary>
    Private Sub PickFirstTransfer(listed As List(Of String))
        AnswerNext(Sub(d)
                         ' Every row is listed before the choice is made, so the test can check
                         ' the whole offer and not only the picked row.
                         Dim grid = CType(d, BFO.Common.FrmSelect).Grid
                         For Each r As DataRow In CType(grid.DataSource, DataTable).Rows
                             listed.Add(r("FGXCode").ToString & "/" & r("FEntryText3").ToString)
                         Next
                         ' The first visible cell of row 0 is used, because CurrentCell can only
                         ' be set to a visible cell.
                         grid.CurrentCell = grid.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                         ' Setting DialogResult on a modal form closes it with that result.
                         d.DialogResult = DialogResult.OK
                     End Sub)
    End Sub

    Private Function Count(sql As String, ParamArray args As Object()) As Integer
        ' "select count(*) from " is prefixed to the argument, so callers pass a table and a where
        ' clause. The args fill @p0, @p1 and so on, as the calls here use them.
        Return CInt(env.oConn.ExecuteScalar("select count(*) from " & sql, args))
    End Function

    Private Function Value(sql As String, ParamArray args As Object()) As Object
        Return env.oConn.ExecuteScalar(sql, args)
    End Function

    Private Function Sheet(bill As String, qty As Double, ParamArray steps As String()) As Integer
        ' Step codes follow the order of the names. For example, Sheet("MKFL001", 10, "车", "包装")
        ' gives GX.001 for 车 and GX.002 for 包装. Filler names such as "a" to "g" push a step to a
        ' later code, such as GX.008.
        Dim ids = steps.Select(Function(s, i) AddStep(env, "GX." & (i + 1).ToString("000"), s)).ToArray()
        ' Every sheet is on item CP1. The returned id is the sheet's FInterID, which the tests use
        ' to filter the flow tables.
        Return AddSheet(env, bill, AddItem(env, "CP1", "产品"), qty, ids)
    End Function

    ' ---------- App_YM, App_EVROBEX ----------

    <Fact>
    Public Sub YM_and_EVROBEX_scan_start_as_with_no_hook()
        For Each c In {"App_YM", "App_EVROBEX"}
            Init(c, "GX.001")
            Sheet("MKFL001", 10, "车")
            Dim f = Open()
            ' The hook object's type name must equal the customer, which proves that this
            ' customer's hook was loaded and not a default.
            Assert.Equal(c, Member(f, "g_TOPExFunc_SubFunc").GetType.Name)
            ScanAt(f, "txtscan", "车", "MKFL001")
            Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001' and FAction=1 and FEmpCode='E01'"))
            ' The forms are closed between customers, so the next Open finds the new form.
            CloseAll()
        Next
    End Sub

    ' ---------- App_BelneNor ----------

    <Fact>
    Public Sub BelneNor_start_asks_on_remaining_quantity_and_saves_on_yes()
        Init("App_BelneNor", "GX.001", "JT1")
        Sheet("MKFL001", 10, "车")
        Dim f = Open()
        ' The answer is registered before the scan, because the question is asked while the scan
        ' is still running.
        Answer("Yes", "是")
        ScanAt(f, "txtscan", "车", "MKFL001")
        ' The recorded prompt must carry the remaining quantity, 10 for a fresh sheet of 10.
        Assert.Contains(seen, Function(s) s.Contains("剩余10"))
        Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001' and FAction=1 and FJTNumber='JT1'"))
    End Sub

    <Fact>
    Public Sub BelneNor_No_on_remaining_quantity_stops_the_start()
        Init("App_BelneNor", "GX.001", "JT1")
        Sheet("MKFL001", 10, "车")
        Dim f = Open()
        Answer("No", "否")
        ScanAt(f, "txtscan", "车", "MKFL001")
        ' Answering No must leave no record at all, not just no start record.
        Assert.Equal(0, Count("t_gxtime"))
    End Sub

    <Fact>
    Public Sub BelneNor_refuses_a_machine_busy_on_another_sheet()
        Init("App_BelneNor", "GX.001", "JT1")
        Sheet("MKFL001", 10, "车")
        Dim f = Open()
        ' a sheet finished on the machine before (grouped first), then the one running on it
        For Each action In {1, 3}
            ' MKFL008 gets a start (action 1) and then a finish (action 3) on JT1, so that sheet
            ' is no longer running. MKFL009 below only starts, so it is the sheet still running on
            ' the machine. The refusal must name MKFL009 and not MKFL008.
            env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG) values('MKFL008','E02','GX.001','JT1',@p0,NOW(),1,0)", action)
        Next
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG) values('MKFL009','E02','GX.001','JT1',1,NOW(),1,0)")
        ' "否" is included so that a yes/no box is answered No and cannot go on to start.
        Answer("OK", "确定", "否")
        ScanAt(f, "txtscan", "车", "MKFL001")
        Assert.Contains(seen, Function(s) s.Contains("此机台已经在启动") AndAlso s.Contains("MKFL009"))
        Assert.Equal(0, Count("t_gxtime where FBillNo='MKFL001'"))
    End Sub

    ' ---------- App_DORTATIX ----------

    <Fact>
    Public Sub DORTATIX_serial_scan_starts_and_completes_one_piece()
        Init("App_DORTATIX", "GX.001")
        Dim id = Sheet("MKFL001", 10, "车")
        Dim f = Open()
        ' The serial SN001 is tied to the sheet through FInterID and stored in FTxt2 with
        ' FTranType 99. This is how a serial scan finds its sheet.
        env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FEntryID,FItemID,FTxt2,FTranType) values(@p0,0,0,'SN001',99)", id)
        ScanAt(f, "txtscan", "车", "SN001")
        Assert.Equal(1, Count("ICMakeFlowEntryMX where FInterID=@p0 and FQtyLP=1", id))
        Assert.Equal(1, CInt(Value("select FQtyLP from ICMakeFlowEntry where FInterID=@p0", id)))
        ' Only one detail row exists, so the unfiltered select returns it.
        Dim mx = CInt(Value("select FID from ICMakeFlowEntryMX"))
        ' A single serial scan writes both a start with FIsLast 0 and a completion with FIsLast 1,
        ' and both point at the same detail row through FIDWG.
        Assert.Equal(1, Count("t_gxtime where FAction=1 and FIDWG=@p0 and FIsLast=0", mx))
        Assert.Equal(1, Count("t_gxtime where FAction=3 and FIDWG=@p0 and FIsLast=1", mx))
    End Sub

    <Fact>
    Public Sub DORTATIX_quick_completion_from_the_start_grid_checks_the_step_of_the_form()
        Init("App_DORTATIX", "GX.001")
        Sheet("MKFL001", 10, "车")
        ' every piece of the step is done already
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FQtyLP=10")
        ' A start an hour ago, planned for 10, gives the start grid a running row to complete
        ' from.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FFPType,FFPTime,FQtyJH) values('MKFL001','E01','GX.001','',1,@p0,1,0,1,@p0,10)", Now.AddMinutes(-60))
        Dim f = Open()
        SelectStep(f, "车")
        Dim vs = Ctl(Of AxFPUSpreadADO.AxfpSpread)(f, "vsContent")
        ' The quantity dialog is answered with 1 before the cell is clicked. The completion must
        ' still be refused, because the step has nothing left.
        AnswerNext(Sub(d)
                         Ctl(Of TextBox)(d, "lpqty").Text = "1"
                         Ctl(Of Button)(d, "btnok").PerformClick()
                     End Sub)
        ClickCell(vs, vs.GetColOrder("FStartKG") - 1, 0)
        ' Pump(300) leaves time for the 200 ms tick and whatever the dialog triggers.
        Pump(300)
        Assert.Equal(0, Count("t_gxtime where FAction=3"))
    End Sub

    <Fact>
    Public Sub DORTATIX_refuses_a_sheet_scan_on_a_sheet_with_serials()
        Init("App_DORTATIX", "GX.001")
        Dim id = Sheet("MKFL001", 10, "车")
        Dim f = Open()
        env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FEntryID,FItemID,FTxt2,FTranType) values(@p0,0,0,'SN001',99)", id)
        Answer("OK", "确定")
        ' The sheet has a serial, so scanning the sheet number itself must be refused with a
        ' message and must write nothing.
        ScanAt(f, "txtscan", "车", "MKFL001")
        Assert.Contains(seen, Function(s) s.Contains("请使用序列号扫码"))
        Assert.Equal(0, Count("t_gxtime"))
    End Sub

    <Fact>
    Public Sub DORTATIX_packing_numbers_boxes_by_the_items_box_size()
        Init("App_DORTATIX", "GX.001,GX.002")
        Dim id = Sheet("MKFL001", 10, "车", "包装")
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FUPC='PO1'")
        ' FStdFixFeeRate 2 on CP1 gives a box size of two pieces.
        env.oConn.ExecuteNonQuery("update t_icitem set FStdFixFeeRate=2 where FNumber='CP1'")
        For Each sn In {"SN001", "SN002", "SN003"}
            env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FEntryID,FItemID,FTxt2,FTranType) values(@p0,0,0,@p1,99)", id, sn)
        Next
        Dim f = Open()
        For Each sn In {"SN001", "SN002", "SN003"}
            ' Each serial is started and completed at 车 first, because packing needs the previous
            ' step done.
            ScanAt(f, "txtscan", "车", sn)
            ScanAt(f, "txtscan", "包装", sn)
        Next
        ' The box number is FUPC, then today's date as yyyyMMdd, then the item number, then a
        ' three-digit box counter.
        Dim box = "PO1" & Now.ToString("yyyyMMdd") & "CP1"
        Dim rows = env.oConn.ExecuteTable("select FXLH,FSeqNoX,FSeqNoI from t_gxtime where FGXCode='GX.002' and FAction=3 order by FID").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & r(2))
        ' With a box size of 2: piece 1 goes to box 001 as position 1, piece 2 to box 001 as
        ' position 2, and piece 3 opens box 002 as position 1.
        Assert.Equal({"SN001 " & box & "001 1", "SN002 " & box & "001 2", "SN003 " & box & "002 1"}, rows)
        Assert.Equal(3, CInt(Value("select FQtyLP from ICMakeFlowEntry where FInterID=@p0 and FEntryID=2", id)))
    End Sub

    <Fact>
    Public Sub DORTATIX_serial_needs_the_previous_step_done()
        Init("App_DORTATIX", "GX.001,GX.002")
        Dim id = Sheet("MKFL001", 10, "车", "包装")
        env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FEntryID,FItemID,FTxt2,FTranType) values(@p0,0,0,'SN001',99)", id)
        Dim f = Open()
        ' SN001 is scanned at packing without 车 being done, so nothing may be recorded.
        ScanAt(f, "txtscan", "包装", "SN001")
        Assert.Equal(0, Count("t_gxtime"))
    End Sub

    <Fact>
    Public Sub SOLNONIX_material_check_marks_scanned_feeders_and_locks_on_a_miss()
        Init("App_SOLNONIX", "GX.001")
        Sheet("MKFL001", 10, "贴片")
        AddItem(env, "M001", "锡膏")
        ' One feeder slot, A1, expects M001, and its FTPStatus starts at 0.
        env.oConn.ExecuteNonQuery("insert into XRXFDLog(JobRevision,seqMemo,fsSetPos,FTPStatus) values('MKFL001','M001','A1',0)")
        ' The unlock key is set as a system property, and only this value may unlock.
        env.oDictSysICProp("FGXScanUnlockKey") = "5501"
        Dim f = Open()
        ' Each prompt (feeder position, unlock key) is answered in turn: a miss locks, only the key
        ' the administrator set unlocks.
        Dim answers As New Dictionary(Of String, Queue(Of String)) From {
            {"站位", New Queue(Of String)({"B9", "A1", "A1"})}, {"密钥", New Queue(Of String)({"2887", "5501"})}}
        ' A separate timer is used because several prompts arrive in turn, and AnswerNext stops
        ' after its first dialog.
        Dim prompts As New Timer With {.Interval = 200}
        timers.Add(prompts)
        AddHandler prompts.Tick, Sub()
                                     ' Only visible modal forms with this caption are taken, so
                                     ' the material-check dialog that holds them is left alone.
                                     Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal AndAlso x.Text = "扫码输入" AndAlso x.Visible)
                                     If box Is Nothing Then Return
                                     ' The prompt's text decides which queue answers it. Each
                                     ' prompt must contain one of the two words.
                                     Dim key = answers.Keys.First(Function(k) DialogText(box).Contains(k))
                                     seen.Add(key)
                                     AllControls(box).OfType(Of TextBox)().First().Text = answers(key).Dequeue()
                                     AllControls(box).OfType(Of Button)().First(Function(x) x.Text.Contains("OK") OrElse x.Text.Contains("确定")).PerformClick()
                                 End Sub
        prompts.Start()
        Dim result As DialogResult
        ' The material-check dialog is caught here. Three scans are fed into txtss inside the
        ' tick, and its DialogResult is read before the dialog is closed.
        AnswerNext(Sub(d)
                         For i = 1 To 3
                             Scan(Ctl(Of TextBox)(d, "txtss"), "L1/M001/20")
                         Next
                         result = d.DialogResult
                         d.Close()
                     End Sub)
        ScanAt(f, "txtscan", "贴片", "MKFL001")
        ' The expected order traces the answers: the miss B9 locks, the wrong key 2887 asks again,
        ' 5501 unlocks, then A1 matches. The third A1 in the queue is never used.
        Assert.Equal({"站位", "密钥", "密钥", "站位"}, seen)
        Assert.Equal(DialogResult.OK, result)
        ' FTPStatus turns to 1 once A1 has been matched.
        Assert.Equal(1, CInt(Value("select FTPStatus from XRXFDLog")))
    End Sub

    ' ---------- App_PRINETO ----------

    <Fact>
    Public Sub PRINETO_start_takes_the_employees_free_machine()
        Init("App_PRINETO", "GX.008", "JT1,JT2")
        ' Seven filler steps make 修整 the eighth step, GX.008, which is the only step E01 may work.
        Sheet("MKFL001", 10, "a", "b", "c", "d", "e", "f", "g", "修整")
        Dim f = Open()
        ' E01 already runs MKFL009 on JT1, so JT1 is busy.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG) values('MKFL009','E01','GX.008','JT1',1,NOW(),1,0)")
        ' 4 of the step's 10 pieces moved on already: the start plans the other 6
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FQtyLP=4 where FEntryID=8")
        ' The machine box is cleared, so the hook has to choose the machine itself. It must take
        ' JT2, E01's other machine.
        Ctl(Of ComboBox)(f, "cmb_jt").SelectedIndex = -1
        ScanAt(f, "txtscan", "修整", "MKFL001")
        Assert.Equal("JT2", CStr(Value("select FJTNumber from t_gxtime where FBillNo='MKFL001' and FAction=1")))
        ' Planned quantity: 10 − 4 = 6.
        Assert.Equal(6, CInt(Value("select FQtyJH from t_gxtime where FBillNo='MKFL001' and FAction=1")))
    End Sub

    ' ---------- App_SOLNONIX ----------

    <Fact>
    Public Sub SOLNONIX_start_at_placement_shows_material_check_and_refuses_a_second_start()
        Init("App_SOLNONIX", "GX.001")
        Sheet("MKFL001", 10, "贴片")
        Dim f = Open()
        Dim dialogs As New List(Of String)
        AnswerNext(Sub(d)
                         dialogs.Add(d.GetType.Name)
                         d.Close()
                     End Sub)
        ScanAt(f, "txtscan", "贴片", "MKFL001")
        Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001' and FAction=1"))
        ' The first start at placement shows the material check, which is closed here unanswered,
        ' and the start is still recorded.
        Assert.Equal({"frmApp_SOLNONIX"}, dialogs)
        AnswerNext(Sub(d)
                         dialogs.Add(d.GetType.Name)
                         d.Close()
                     End Sub)
        ScanAt(f, "txtscan", "贴片", "MKFL001")
        ' The second scan raises one more dialog but writes no second record.
        Assert.Equal(2, dialogs.Count)
        Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001'"))
    End Sub

    <Fact>
    Public Sub SOLNONIX_completion_at_placement_waits_for_every_material_scanned()
        Init("App_SOLNONIX", "GX.001")
        Sheet("MKFL001", 10, "贴片")
        AddItem(env, "M001", "锡膏")
        env.oConn.ExecuteNonQuery("insert into XRXFDLog(JobRevision,seqMemo,fsSetPos,FTPStatus) values('MKFL001','M001','A1',0)")
        ' An open start from 30 minutes ago, planned for 10, is what the completion scans against.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FQtyJH) values('MKFL001','E01','GX.001','',1,@p0,1,0,10)", Now.AddMinutes(-30))
        Dim f = Open()
        ' The material check is closed without scanning, so the completion must not be written.
        AnswerNext(Sub(d) d.Close())
        ScanAt(f, "txtscan3", "贴片", "MKFL001")
        Assert.Equal(0, Count("t_gxtime where FAction=3"))
        AnswerNext(Sub(d)
                       ' AnswerInput is registered before M001 is scanned, because that scan
                       ' raises an input box asking for the slot, answered here with A1. Its
                       ' snapshot already includes this dialog, so only the new input box is
                       ' taken.
                       AnswerInput("A1")
                       Scan(Ctl(Of TextBox)(d, "txtss"), "M001")
                   End Sub)
        ScanAt(f, "txtscan3", "贴片", "MKFL001")
        ' The completion is tied to a detail row, shown by FIDWG above 0.
        Assert.Equal(1, Count("t_gxtime where FAction=3 and FIDWG>0"))
    End Sub

    ' ---------- App_BelneNorSC2 ----------

    <Fact>
    Public Sub BelneNorSC2_asks_the_password_on_employee_change()
        Init("App_BelneNorSC2", "GX.001")
        ' Every employee gets the password 123.
        env.oConn.ExecuteNonQuery("update t_emp set fmcode='123'")
        ' The form is opened by hand, because Open would scan E01 without answering the password
        ' prompt.
        Host.HostEnv.CreateEntry("PrileRia.Rpt28501").Show(env)
        Pump(200)
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTZT")
        ' A wrong password must leave E01's name off the form.
        AnswerInput("999")
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Assert.NotEqual("张三", Ctl(Of Label)(f, "lbl_EmpName").Text)
        AnswerInput("123")
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Assert.Equal({"验证密码", "验证密码"}, seen)
        Assert.Equal("张三", Ctl(Of Label)(f, "lbl_EmpName").Text)
    End Sub

    <Fact>
    Public Sub BelneNorSC2_one_scan_step_completes_itself_and_notifies()
        Init("App_BelneNorSC2", "GX.001")
        Dim id = Sheet("MKFL001", 10, "完工申请", "包装")
        ' Steps live in t_icitem, and FGXOnlyOne on GX.001 makes one scan both start and complete
        ' the step.
        env.oConn.ExecuteNonQuery("update t_icitem set FGXOnlyOne=1 where FNumber='GX.001'")
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FMOInterID=7,FMOEntryID=1,FUPC='PO1'")
        ' A material row for MO 7/1 must exist. Without one, the completion application is
        ' refused, as the next test shows.
        env.oConn.ExecuteNonQuery("insert into ICBackEntry(FInterID,FEntryID,FItemID,FMOInterID,FMOEntryID,FEntryNum1,FEntryNum2,FAuxQty) values(1,1,0,7,1,5,5,0)")
        AddEmp(env, "E02", "李四")
        ' FIsTZZT marks E02 as the employee to notify.
        env.oConn.ExecuteNonQuery("update t_emp set FIsTZZT=1 where FNumber='E02'")
        Dim f = Open()
        ScanAt(f, "txtscan", "完工申请", "MKFL001")
        Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001' and FAction=1"))
        Assert.Equal(1, Count("t_gxtime where FBillNo='MKFL001' and FAction=3 and FIDWG>0"))
        Assert.Equal(1, Count("ICMakeFlowEntryMX where FInterID=@p0", id))
        ' The message names E02 as recipient and E01 as sender, with the sheet id and bill number.
        Assert.Equal(1, Count("T_TOPWxMes where FUserNameD='李四' and FUserNameS='张三' and FInterID=@p0 and FDesc2='MKFL001'", id))
    End Sub

    <Fact>
    Public Sub BelneNorSC2_completion_application_of_a_plan_without_material_is_refused()
        Init("App_BelneNorSC2", "GX.001")
        Sheet("MKFL001", 10, "完工申请", "包装")
        env.oConn.ExecuteNonQuery("update t_icitem set FGXOnlyOne=1 where FNumber='GX.001'")
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FMOInterID=7,FMOEntryID=1")
        Dim f = Open()
        ' With no ICBackEntry row for the MO, the refusal message is answered so that the scan can
        ' finish.
        Answer("OK", "确定")
        ScanAt(f, "txtscan", "完工申请", "MKFL001")
        Assert.Contains(seen, Function(s) s.Contains("无备料"))
        Assert.Equal(0, Count("t_gxtime where FAction=3"))
    End Sub

    <Fact>
    Public Sub BelneNorSC2_top_up_step_records_the_material_in_frmApp_BelneNorSC2()
        Init("App_BelneNorSC2", "GX.001")
        Sheet("MKFL001", 10, "补料", "包装")
        env.oConn.ExecuteNonQuery("update t_icitem set FGXOnlyOne=1 where FNumber='GX.001'")
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FMOInterID=7,FMOEntryID=1")
        Dim m = AddItem(env, "M001", "螺丝")
        ' The material row is set up with EntryNum1 100, EntryNum2 15 and AuxQty 85.
        env.oConn.ExecuteNonQuery("insert into ICBackEntry(FInterID,FEntryID,FItemID,FMOInterID,FMOEntryID,FEntryNum1,FEntryNum2,FAuxQty) values(3,1,@p0,7,1,100,15,85)", m)
        Dim f = Open()
        AnswerNext(Sub(d)
                         seen.Add(d.Text)
                         Dim grid = Ctl(Of DataGridView)(d, "vsContent")
                         Dim col = grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "FBLQty")
                         ' The top-up quantity 5 is entered in FBLQty before OK.
                         grid.Rows(0).Cells(col.Index).Value = 5
                         Ctl(Of Button)(d, "okbtn").PerformClick()
                     End Sub)
        ScanAt(f, "txtscan", "补料", "MKFL001")
        Assert.Single(seen)
        ' 15 − 5 = 10 and 85 + 5 = 90.
        Assert.Equal("10|90", CStr(Value("select concat(round(FEntryNum2),'|',round(FAuxQty)) from ICBackEntry")))
        Assert.Equal(1, Count("t_ZTQLBLLog where FActionType=2 and FActionQty=5 and FQLQty=10 and FActionName='补料'"))
        Assert.Equal(1, Count("t_gxtime where FAction=3 and FIDWG>0"))
    End Sub

    <Fact>
    Public Sub BelneNorSC2_issue_step_records_the_shortage_of_the_entered_rows_only()
        Init("App_BelneNorSC2", "GX.001")
        Sheet("MKFL001", 10, "发料", "包装")
        env.oConn.ExecuteNonQuery("update t_icitem set FGXOnlyOne=1 where FNumber='GX.001'")
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FMOInterID=7,FMOEntryID=1")
        env.oConn.ExecuteNonQuery("insert into ICBackEntry(FInterID,FEntryID,FItemID,FMOInterID,FMOEntryID,FEntryNum1,FEntryNum2,FAuxQty) values(3,1,@p0,7,1,100,15,80)", AddItem(env, "M001", "螺丝"))
        env.oConn.ExecuteNonQuery("insert into ICBackEntry(FInterID,FEntryID,FItemID,FMOInterID,FMOEntryID,FEntryNum1,FEntryNum2,FAuxQty) values(3,2,@p0,7,1,50,0,50)", AddItem(env, "M002", "垫片"))
        Dim f = Open()
        AnswerNext(Sub(d)
                         Dim grid = Ctl(Of DataGridView)(d, "vsContent")
                         Dim col = Function(name As String) grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = name).Index
                         ' Only the M002 row is edited, and M001 is left untouched.
                         Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(col("FNumber")).Value) = "M002")
                         row.Cells(col("FEntryNum2")).Value = 5
                         Ctl(Of Button)(d, "okbtn").PerformClick()
                     End Sub)
        ScanAt(f, "txtscan", "发料", "MKFL001")
        ' M002 goes from 0|50 to 5|45, while M001 keeps 15|80.
        Assert.Equal({"15|80", "5|45"}, env.oConn.ExecuteTable("select concat(round(FEntryNum2),'|',round(FAuxQty)) from ICBackEntry order by FEntryID").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' One log row means only the edited row is logged.
        Assert.Equal(1, Count("t_ZTQLBLLog"))
    End Sub

    ' ---------- App_LJ ----------

    <Fact>
    Public Sub LJ_completion_at_CNC_in_asks_frmApp_LJ_and_cancel_stops_it()
        Init("App_LJ", "GX.001")
        Sheet("MKFL001", 10, "CNC入库")
        Dim f = Open()
        ' The start needs no answer; the completions below each raise one dialog.
        ScanAt(f, "txtscan", "CNC入库", "MKFL001")
        ' Cancel on the dialog must stop the completion.
        Answer("Cancel", "取消")
        ScanAt(f, "txtscan3", "CNC入库", "MKFL001")
        Assert.Equal(0, Count("t_gxtime where FAction=3"))
        Answer("OK", "确定")
        ScanAt(f, "txtscan3", "CNC入库", "MKFL001")
        Assert.Equal(2, seen.Count)
        ' Each recorded caption starts with the step name, as Answer writes "caption: texts".
        Assert.All(seen, Sub(x) Assert.StartsWith("CNC入库: ", x))
        Assert.Equal(1, Count("t_gxtime where FAction=3"))
        ' Only the confirmed completion creates a detail row.
        Assert.Equal(1, Count("ICMakeFlowEntryMX"))
    End Sub

    ' ---------- App_PRINETO: completion ----------

    <Fact>
    Public Sub PRINETO_completion_confirms_the_flow_entry()
        Init("App_PRINETO", "GX.008")
        Dim id = Sheet("MKFL001", 10, "a", "b", "c", "d", "e", "f", "g", "修整")
        Dim f = Open()
        ScanAt(f, "txtscan", "修整", "MKFL001")
        ScanAt(f, "txtscan3", "修整", "MKFL001")
        Assert.Equal(1, Count("t_gxtime where FAction=3"))
        Assert.Equal(1, Count("ICMakeFlowEntryMX where FInterID=@p0", id))
    End Sub

    <Fact>
    Public Sub PRINETO_inspection_completion_shows_the_discharge_panel_and_update_stores_it()
        Init("App_PRINETO", "GX.001")
        Dim id = Sheet("MKFL001", 10, "检验")
        Dim f = Open()
        ScanAt(f, "txtscan", "检验", "MKFL001")
        ScanAt(f, "txtscan3", "检验", "MKFL001")
        Assert.Equal(1, Count("ICMakeFlowEntryMX where FInterID=@p0", id))
        ' Clicking the completed row shows the discharge panel for it.
        ClickCell(Ctl(Of DataGridView)(f, "vsContent3"), 1, 0)
        Dim panel = AllControls(f).First(Function(c) c.GetType.Name = "Discharge_PRINETO")
        Assert.True(panel.Visible)
        Ctl(Of ComboBox)(panel, "cmb_bx").SelectedItem = "不合格"
        Ctl(Of TextBox)(panel, "txt_bx").Text = "裂纹"
        Ctl(Of Button)(f, "btn_update3").PerformClick()
        Pump(50)
        ' The edited result and note go into FEntryText5, and the other three fields keep their
        ' default.
        Assert.Equal("[不合格]裂纹|[合格]|[合格]|[合格]", CStr(Value("select concat_ws('|',FEntryText5,FEntryText6,FEntryText7,FEntryText8) from ICMakeFlowEntryMX")))
    End Sub

    <Fact>
    Public Sub PRINETO_step_change_names_the_previous_steps_of_the_chosen_step()
        Init("App_PRINETO", "GX.001,GX.002")
        Sheet("MKFL001", 10, "注射", "摆舟")
        ' FModel on GX.002 names its previous step.
        env.oConn.ExecuteNonQuery("update t_icitem set FModel='注射' where FNumber='GX.002'")
        Dim f = Open()
        ' The log file builds up across tests, so matching lines are counted before and after
        ' instead of searched for.
        Dim toasts = Function() IO.File.ReadAllLines(BFO.Log.FilePath).Count(Function(l) l.Contains("上个工序是 [注射]"))
        Dim before = toasts()
        SelectStep(f, "摆舟")
        ' Selecting 摆舟 adds exactly one toast naming its previous step.
        Assert.Equal(before + 1, toasts())
    End Sub

    <Fact>
    Public Sub PRINETO_batch_start_takes_date_and_note_from_FrmBatchInput()
        Init("App_PRINETO", "GX.008")
        Sheet("MKFL001", 10, "a", "b", "c", "d", "e", "f", "g", "修整")
        Dim f = Open()
        ScanAt(f, "txtscan", "修整", "MKFL001")
        ' The start is moved 10 minutes back before the pause scan.
        env.oConn.ExecuteNonQuery("update t_gxtime set FActionTime=@p0", Now.AddMinutes(-10))
        ' The pause puts the sheet into vsContent2, where it can be ticked for a batch start.
        ScanAt(f, "txtscan2", "修整", "MKFL001")
        Dim grid = Ctl(Of DataGridView)(f, "vsContent2")
        Dim sel = grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) String.Equals(c.DataPropertyName, "FSel", StringComparison.OrdinalIgnoreCase))
        ' FSel is found without regard to case and ticked on the first row.
        grid.Rows(0).Cells(sel.Index).Value = 1
        AnswerNext(Sub(d)
                         seen.Add(d.GetType.Name)
                         Ctl(Of TextBox)(d, "txt_FNote").Text = "入炉"
                         Ctl(Of Button)(d, "btn_OK").PerformClick()
                     End Sub)
        Ctl(Of Button)(f, "btn_BatchStart").PerformClick()
        Pump(100)
        Assert.Equal({"FrmBatchInput"}, seen)
        ' The note lands in FPauseYY, and the batch dialog sets FEntryDate1.
        Assert.Equal(1, Count("t_gxtime where FAction=1 and FPauseYY='入炉' and FEntryDate1 is not null"))
    End Sub

    <Fact>
    Public Sub PRINETO_debinding_start_lists_the_boat_loading_transfers_in_subgroup_mode()
        Init("App_PRINETO", "GX.002")
        ' FGXTimeOneBillNoToMulti 1 turns on subgroup mode.
        env.oDictSysICProp("FGXTimeOneBillNoToMulti") = "1"
        Sheet("MKFL001", 10, "摆舟", "催化脱脂")
        For Each e In {"E02", "E03"}
            ' E02 and E03 each completed 5 at GX.002 an hour ago.
            env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FQtyLP,JZFQTY,FYWGSL,FEntryText5) values('MKFL001',@p0,'GX.002','',3,@p1,1,0,5,5,5,'MKFL001')", e, Now.AddHours(-1))
        Next
        Dim f = Open()
        ' A registered answer records any dialog that appears, so an empty seen proves that none
        ' was shown.
        Answer("OK")
        ScanAt(f, "txtscan", "催化脱脂", "MKFL001")
        Assert.Empty(seen)
        Assert.Equal(1, Count("t_gxtime where FEmpCode='E01' and FAction=1 and FGXCode='GX.002'"))
    End Sub

    <Fact>
    Public Sub PRINETO_sintering_start_after_the_previous_step_plans_what_is_left()
        Init("App_PRINETO", "GX.005")
        ' 烧结 is the fifth step, GX.005.
        Sheet("MKFL001", 10, "注射", "摆舟", "催化脱脂", "热脱脂", "烧结")
        ' FQtyLP 3 on entry 5 is taken off what the step can plan.
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FQtyLP=3 where FEntryID=5")
        ' The previous step, GX.004, was completed with 10 pieces.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FQtyLP,FEntryText3) values('MKFL001','E02','GX.004','',3,@p0,1,1,10,'')", Now.AddHours(-1))
        Dim f = Open()
        Answer("OK", "确定")
        ScanAt(f, "txtscan", "烧结", "MKFL001")
        Assert.Empty(seen)
        ' Planned quantity: 10 − 3 = 7.
        Assert.Equal(7, CInt(Value("select FQtyJH from t_gxtime where FBillNo='MKFL001' and FAction=1 and FGXCode='GX.005'")))
    End Sub

    <Fact>
    Public Sub PRINETO_boat_loading_start_with_no_finished_injection_offers_the_employees_steps()
        Init("App_PRINETO", "GX.002")
        env.oDictSysICProp("FGXTimeOneBillNoToMulti") = "1"
        Sheet("MKFL001", 10, "注射", "摆舟")
        Dim f = Open()
        Dim listed As New List(Of String)
        PickFirstTransfer(listed)
        ScanAt(f, "txtscan", "摆舟", "MKFL001")
        ' With no finished injection, the pick list only offers E01's own step, with an empty
        ' transfer order.
        Assert.Equal({"GX.002/"}, listed)
        Assert.Equal(1, Count("t_gxtime where FEmpCode='E01' and FAction=1 and FGXCode='GX.002'"))
    End Sub

    <Fact>
    Public Sub PRINETO_boat_loading_start_offers_the_transfer_orders_and_the_employees_steps()
        Init("App_PRINETO", "GX.002")
        env.oDictSysICProp("FGXTimeOneBillNoToMulti") = "1"
        Sheet("MKFL001", 10, "注射", "摆舟")
        ' A finished injection under transfer order ZY01, subgroup A, with 6 pieces.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FQtyLP,JZFQTY,FYWGSL,FEntryText3,FSubGroup) values('MKFL001','E02','GX.001','',3,@p0,1,0,6,6,6,'ZY01','A')", Now.AddHours(-1))
        Dim f = Open()
        Dim listed As New List(Of String)
        PickFirstTransfer(listed)
        ScanAt(f, "txtscan", "摆舟", "MKFL001")
        ' The transfer order is listed first and E01's bare step second. Picking the first row
        ' carries ZY01 into the start's FEntryText3.
        Assert.Equal({"GX.002/ZY01", "GX.002/"}, listed)
        Assert.Equal(1, Count("t_gxtime where FEmpCode='E01' and FAction=1 and FGXCode='GX.002' and FEntryText3='ZY01'"))
    End Sub

End Class
