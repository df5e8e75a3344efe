' Scan form frmBillJXCEntryDTZT, its edit panels, grid buttons, batch buttons, tasks and pickers,
' opened as the host opens it: PrileRia.Rpt28501.
Public Class ZtEditTests
    Implements IDisposable

    ''' <summary>
    ''' Set by Init. Every helper below works through its connection, so each test must call Init
    ''' first.
    ''' </summary>
    Private env As BFO.Env
    ''' <summary>
    ''' sheetId is the FInterID of MKFL001. gx1 and gx9 are the ids returned by AddStep, reused when
    ''' tests add entries for more sheets.
    ''' </summary>
    Private sheetId, gx1, gx9 As Integer

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>Employees E01 张三 (machine JT1) and E02 李四, machines JT1/JT2, sheet MKFL001 of 10 pieces over step GX1 车 and GX9 修.</summary>
    Private Sub Init(Optional customer As String = Nothing)
        ' A customer code is passed through to the host environment; two tests pass one to get
        ' customer-specific buttons and dialogs.
        env = HostEnvironment(customer)
        Data.Clean(env)
        AddEmp(env, "E01", "张三", "GX1", "JT1")
        AddEmp(env, "E02", "李四", "GX1", "JT2")
        AddMachine(env, "JT1", "一号机")
        AddMachine(env, "JT2", "二号机")
        gx1 = AddStep(env, "GX1", "车")
        gx9 = AddStep(env, "GX9", "修")
        ' The steps are passed in order gx1 then gx9. The sheet's quantity of 10 is what a full
        ' completion of GX1 reaches.
        sheetId = AddSheet(env, "MKFL001", AddItem(env, "CP1", "产品"), 10, gx1, gx9)
    End Sub

    Private Function Open(Optional emp As String = "E01") As Form
        Host.HostEnv.CreateEntry("PrileRia.Rpt28501").Show(env)
        ' The pump lets the plug-in load its form before the form is looked up by its type name.
        Pump(100)
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTZT")
        ' The employee number is scanned as a user does; passing Nothing skips that step.
        If emp IsNot Nothing Then Scan(Ctl(Of TextBox)(f, "txtEmpCode"), emp)
        Return f
    End Function

    ''' <summary>A t_gxtime row of action 1/2/3; plan = a planned start (FFPType 1), which the start grid lists in 启动 mode.</summary>
    Private Function AddTime(billNo As String, gx As String, action As Integer, Optional emp As String = "E01", Optional fidwg As Integer = 0,
                             Optional minutesAgo As Integer = 30, Optional plan As Boolean = False, Optional isLast As Integer = 1, Optional jt As String = "JT1") As Integer
        ' Rows get their times from minutesAgo, so the order of a cycle (start, pause, complete)
        ' follows from the minutes given.
        Dim t = Now.AddMinutes(-minutesAgo)
        ' FFPType and FFPTime are set only for a planned start, and FFPTime is otherwise written
        ' as DBNull. FQtyJH is always 10.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FFPType,FFPTime,FQtyJH) values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,10)",
                                  billNo, emp, gx, jt, action, t, isLast, fidwg, If(plan, 1, 0), If(plan, CType(t, Object), DBNull.Value))
        ' LAST_INSERT_ID() is read on the same connection right after the insert, so it is this
        ' row's FID.
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    ''' <summary>A completed cycle start → complete of GX1 by E01 with its detail (10 good pieces) and the rollup; returns the detail's FID.</summary>
    Private Function AddCompleted(Optional qtyBLP As Integer = 0) As Integer
        ' The detail is inserted first, so that both time rows below can carry its FID in FIDWG.
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FEntryID,FItemIDNumber,FItemIDName,FQtyLP,FQtyBLP,FEntryText2) values(@p0,1,'GX1','车',10,@p1,'张三')", sheetId, qtyBLP)
        Dim mx = CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
        ' The rollup entry 1 of the sheet is given the same quantities as the detail.
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FQtyLP=10, FQtyBLP=@p1 where FInterID=@p0 and FEntryID=1", sheetId, qtyBLP)
        ' The start is written with isLast 0, which leaves the completion 10 minutes ago as the
        ' latest row of the cycle.
        AddTime("MKFL001", "GX1", 1, fidwg:=mx, minutesAgo:=60, isLast:=0)
        AddTime("MKFL001", "GX1", 3, fidwg:=mx, minutesAgo:=10)
        Return mx
    End Function

    ''' <summary>The completion-state filter set to 全部 by the user: all three grids reload.</summary>
    Private Sub ShowAll(f As Form)
        Dim c = Ctl(Of ComboBox)(f, "cmb_wgzt")
        ' When the index is already 0, it is moved to 2 first. Setting 0 again would otherwise be
        ' no change and raise no selection event, and the grids would not reload.
        If c.SelectedIndex = 0 Then c.SelectedIndex = 2
        c.SelectedIndex = 0
        Pump(50)
    End Sub

    Private Function Grid(f As Form, name As String) As AxFPUSpreadADO.AxfpSpread
        Return Ctl(Of AxFPUSpreadADO.AxfpSpread)(f, name)
    End Function

    Private Sub Tick(vs As AxFPUSpreadADO.AxfpSpread, ParamArray rows As Integer())
        For Each r In rows
            ' Grid rows are 1-based here; FSel 1 marks a row as ticked.
            vs.Int("FSel", r) = 1
        Next
    End Sub

    Private Function Scalar(sql As String, ParamArray args As Object()) As Object
        Return env.oConn.ExecuteScalar(sql, args)
    End Function

    Private Sub Click(f As Form, button As String)
        Ctl(Of Button)(f, button).PerformClick()
        Pump(50)
    End Sub

    ''' <summary>Picks in the host selector: the row whose column col holds value (or the first row), then OK.</summary>
    Private Sub AnswerSelect(Optional col As String = Nothing, Optional value As String = Nothing)
        AnswerDialog(Sub(d)
                         Dim g = Ctl(Of DataGridView)(d, "grid")
                         ' With no column given, the first row is taken.
                         Dim row = g.Rows.Cast(Of DataGridViewRow).First(Function(r) col Is Nothing OrElse CStr(r.Cells(col).Value) = value)
                         ' A DataGridView's CurrentCell must be a visible cell, so the first
                         ' visible cell of the row is used.
                         g.CurrentCell = row.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                         Ctl(Of Button)(d, "btnOK").PerformClick()
                     End Sub)
    End Sub

    Private Sub AnswerYes()
        ' Setting DialogResult closes the modal dialog with Yes.
        AnswerDialog(Sub(d) d.DialogResult = DialogResult.Yes)
    End Sub

    ' ---------- tests ----------

    <Fact>
    Public Sub Grid_click_fills_the_panel_and_update_saves_it()
        Init()
        ' A pause (action 2) is the row that the second grid lists.
        Dim fid = AddTime("MKFL001", "GX1", 2, minutesAgo:=5)
        Dim f = Open()
        ShowAll(f)
        Dim vs2 = Grid(f, "vsContent2")
        ' ClickCell uses 0-based indexes, so row 0 is the first data row.
        ClickCell(vs2, vs2.GetColOrder("FBillNo") - 1, 0)
        Assert.Equal("GX1", Ctl(Of TextBox)(f, "txt_FGXCode2").Text)
        Assert.Equal("车", Ctl(Of Label)(f, "lbl_FGXName2").Text)
        Ctl(Of TextBox)(f, "txt_FNote2").Text = "换刀"
        Ctl(Of TextBox)(f, "txt_ZTYY").Text = "缺料"
        Click(f, "btn_update2")
        ' The note goes to FPauseYY and the reason to FPauseYY1.
        Assert.Equal("换刀|缺料", CStr(Scalar("select concat(FPauseYY,'|',FPauseYY1) from t_gxtime where FID=@p0", fid)))
    End Sub

    <Fact>
    Public Sub Moving_a_start_to_another_subgroup_gives_its_old_group_back_its_pause()
        Init()
        ' The test depends on this system option being 1.
        env.oDictSysICProp("FGXTimeOneBillNoToMulti") = "1"
        AddTime("MKFL001", "GX1", 1, minutesAgo:=60, isLast:=0)
        Dim paused = AddTime("MKFL001", "GX1", 2, minutesAgo:=40, isLast:=0)
        Dim started = AddTime("MKFL001", "GX1", 1, minutesAgo:=20)
        ' The whole history, start then pause then start, is put in subgroup A.
        env.oConn.ExecuteNonQuery("update t_gxtime set FSubGroup='A'")
        Dim f = Open()
        ShowAll(f)
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        ClickCell(vs, vs.GetColOrder("FBillNo") - 1, 0)
        Ctl(Of TextBox)(f, "txt_FSubGroup1").Text = "B"
        Click(f, "btn_update")
        Assert.Equal("B", CStr(Scalar("select FSubGroup from t_gxtime where FID=@p0", started)))
        ' Once the latest start leaves subgroup A, the earlier pause becomes FIsLast 1 again and
        ' shows in the second grid.
        Assert.Equal(1, CInt(Scalar("select FIsLast from t_gxtime where FID=@p0", paused)))
        Assert.Equal(1, Grid(f, "vsContent2").DataRowCnt)
    End Sub

    <Fact>
    Public Sub Delete_on_the_complete_grid_cancels_the_completion()
        Init()
        Dim mx = AddCompleted()
        Dim f = Open()
        ShowAll(f)
        Dim vs3 = Grid(f, "vsContent3")
        Assert.Equal(1, vs3.DataRowCnt)
        Tick(vs3, 1)
        ' The answer is armed before the click, because the confirmation blocks inside the
        ' button's handler.
        AnswerYes()
        Click(f, "btn_delete3")
        ' The cancel removes the detail, sets the rollup back to 0, and deletes the completion
        ' row.
        Assert.Equal(0L, CLng(Scalar("select count(*) from ICMakeFlowEntryMX")))
        Assert.Equal(0D, CDec(Scalar("select FQtyLP from ICMakeFlowEntry where FInterID=@p0 and FEntryID=1", sheetId)))
        Assert.Equal(0L, CLng(Scalar("select count(*) from t_gxtime where FAction=3")))
        Assert.Equal(0, vs3.DataRowCnt)
    End Sub

    <Fact>
    Public Sub Grid_double_click_sorts_by_a_header_and_opens_a_row_flow_card_attachments()
        Init()
        AddTime("MKFL001", "GX1", 2, minutesAgo:=5)
        ' The second sheet has no entries, yet its pause is still listed.
        env.oConn.ExecuteNonQuery("insert into ICMakeFlow(FBillNo,FItemID,FQtyDD,FQtyTL) values('MKFL000',0,5,5)")
        AddTime("MKFL000", "GX1", 2, minutesAgo:=4)
        Dim f = Open()
        ShowAll(f)
        Dim vs2 = Grid(f, "vsContent2")
        ' The rows start in time order: MKFL001's pause is 5 minutes old and MKFL000's is 4
        ' minutes old.
        Assert.Equal("MKFL001", vs2.Txt("FBillNo", 1))
        Dim r = vs2.GetCellDisplayRectangle(vs2.GetColOrder("FBillNo") - 1, -1, False)
        ' Only the double-click event is raised on header row -1, which sorts by bill number and
        ' puts MKFL000 first.
        CallMethod(vs2, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0))
        Assert.Equal("MKFL000", vs2.Txt("FBillNo", 1))
        ' Row index 1 is now MKFL001, so the attachments window opened carries sheetId in its
        ' title.
        ClickCell(vs2, vs2.GetColOrder("FBillNo") - 1, 1, doubleClick:=True)
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Name = "frmHostWindow" AndAlso x.Text.StartsWith("附件 " & sheetId))
    End Sub

    <Fact>
    Public Sub Batch_pause_pauses_the_ticked_starts()
        Init()
        AddTime("MKFL001", "GX1", 1, minutesAgo:=20)
        env.oConn.ExecuteNonQuery("insert into ICMakeFlow(FBillNo,FItemID,FQtyDD,FQtyTL) values('MKFL002',0,5,5)")
        ' This follows directly on the ICMakeFlow insert, so it returns MKFL002's FInterID.
        Dim id2 = CInt(Scalar("select LAST_INSERT_ID()"))
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntry(FInterID,FEntryID,FItemID,FQtyJH) values(@p0,1,@p1,5)", id2, gx1)
        AddTime("MKFL002", "GX1", 1, minutesAgo:=15)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        Assert.Equal(2, vs.DataRowCnt)
        Tick(vs, 1, 2)
        Click(f, "btn_BatchPause")
        ' Each ticked start gets a pause by E01, which becomes the latest row, and no start stays
        ' latest.
        Assert.Equal(2L, CLng(Scalar("select count(*) from t_gxtime where FAction=2 and FIsLast=1 and FEmpCode='E01'")))
        Assert.Equal(0L, CLng(Scalar("select count(*) from t_gxtime where FAction=1 and FIsLast=1")))
        Assert.Equal(2, Grid(f, "vsContent2").DataRowCnt)
    End Sub

    <Fact>
    Public Sub Dispatch_copies_the_start_to_the_chosen_machines()
        Init()
        ' E01's machines become JT1 and JT2, while the start itself runs on JT1, the AddTime
        ' default.
        env.oConn.ExecuteNonQuery("update t_emp set FJTNumber='JT1,JT2' where FNumber='E01'")
        Dim fid = AddTime("MKFL001", "GX1", 1)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        AnswerDialog(Sub(d)
                         ' The second answer is armed inside the first one, before OK, for the
                         ' message that refusing JT1 opens.
                         AnswerDialog(Sub(m) m.DialogResult = DialogResult.OK)
                         Ctl(Of Button)(d, "btnOK").PerformClick()
                     End Sub)
        ClickCell(vs, vs.GetColOrder("FStartKG") - 1, 0)
        ' The nested answers each wait on a 200 ms timer, so the pump runs long enough for both to
        ' act.
        Pump(300)
        ' JT1 runs it already (refused with a message), JT2 gets its copy
        Assert.Equal(1L, CLng(Scalar("select count(*) from t_gxtime where FIDPG=@p0 and FJTNumber='JT2' and FAction=1 and FIsLast=1", fid)))
    End Sub

    <Fact>
    Public Sub Quick_completion_through_the_quantity_dialog()
        Init()
        ' A planned start is listed in the start grid without ShowAll.
        AddTime("MKFL001", "GX1", 1, minutesAgo:=60, plan:=True)
        Dim f = Open()
        Dim vs = Grid(f, "vsContent")
        Assert.Equal(1, vs.DataRowCnt)
        AnswerDialog(Sub(d)
                         Ctl(Of TextBox)(d, "lpqty").Text = "8"
                         Ctl(Of TextBox)(d, "blpqty").Text = "2"
                         Ctl(Of Button)(d, "btnok").PerformClick()
                     End Sub)
        ClickCell(vs, vs.GetColOrder("FStartKG") - 1, 0)
        Pump(300)
        Assert.Equal(1L, CLng(Scalar("select count(*) from t_gxtime where FAction=3 and FIDWG>0")))
        ' Good 8 and bad 2 from the dialog end up in the detail, and the completion row is linked
        ' to it through FIDWG.
        Assert.Equal("8|2", CStr(Scalar("select concat(cast(FQtyLP as signed),'|',cast(FQtyBLP as signed)) from ICMakeFlowEntryMX")))
    End Sub

    <Fact>
    Public Sub Repair_list_saves_the_reasons_and_restarts_the_chosen_items_on_the_repair_step()
        Init()
        ' The option names GX9 as the step that the repair list restarts items on.
        env.oDictSysICProp("FGXFixTargetNumber") = "GX9"
        AddCompleted(qtyBLP:=2)
        Dim id2 = AddSheet(env, "MKFL002", AddItem(env, "CP2", "产品二"), 10, gx1, gx9)
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FEntryID,FItemIDNumber,FItemIDName,FQtyLP,FQtyBLP,FEntryText2) values(@p0,1,'GX1','车',8,2,'张三')", id2)
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntry set FQtyLP=8 where FEntryID=1")
        Dim f = Open()
        AnswerDialog(Sub(d)
                         Dim g = Ctl(Of AxFPUSpreadADO.AxfpSpread)(d, "vsContent")
                         ' Rows 1 and 2 of the repair list are ticked and each gets a reason
                         ' before Button1 is clicked.
                         For r = 1 To 2
                             g.Int("FSel", r) = 1
                             g.Txt("FBLYY", r) = "划伤"
                         Next
                         Ctl(Of Button)(d, "Button1").PerformClick()
                     End Sub)
        Click(f, "btnFixList")
        Pump(200)
        Assert.Equal(2L, CLng(Scalar("select count(*) from ICMakeFlowEntryMX where FBLYY='划伤'")))
        ' Each of the two bills gets a start on GX9 by E01, the employee who is logged in.
        Assert.Equal(2L, CLng(Scalar("select count(*) from t_gxtime where FGXCode='GX9' and FAction=1 and FEmpCode='E01' and FBillNo in ('MKFL001','MKFL002')")))
    End Sub

    <Fact>
    Public Sub Task_list_picks_a_task_and_change_hands_it_on()
        Init()
        Dim mx = AddCompleted()
        ' FJSR and FDateJS make the detail one of E01's tasks, so the button counts 1.
        env.oConn.ExecuteNonQuery("update ICMakeFlowEntryMX set FJSR='张三', FDateJS=NOW()")
        Dim f = Open()
        Assert.Equal("任务列表(1)", Ctl(Of Button)(f, "btn_EmpJsCount").Text)
        ' The answer picks the first task and is armed before the click that opens the selector.
        AnswerSelect()
        Click(f, "btn_EmpJsCount")
        Dim lbl = Ctl(Of Label)(f, "Label_Js_task")
        Assert.Equal("任务:MKFL001 车", lbl.Text)
        AnswerSelect("FNumber", "E02")
        ' Handing the task to E02 writes E02's name, not the number, into FJSR and hides the task
        ' label and panel.
        Click(f, "btn_JsChange")
        Assert.Equal("李四", CStr(Scalar("select FJSR from ICMakeFlowEntryMX where FID=@p0", mx)))
        Assert.False(lbl.Visible)
        Assert.False(Ctl(Of Panel)(f, "Panel_JS").Visible)
    End Sub

    <Fact>
    Public Sub Pickers_fill_their_boxes_and_number_boxes_take_numbers_only()
        Init()
        Dim f = Open()
        Dim jt = Ctl(Of TextBox)(f, "txt_FJTNumber2")
        AnswerSelect("FNumber", "JT2")
        ' Double-clicking the machine box opens the selector, and the answer picks JT2.
        CallMethod(jt, "OnDoubleClick", EventArgs.Empty)
        Pump(50)
        Assert.Equal("JT2", jt.Text)
        Dim jjr = Ctl(Of TextBox)(f, "txt_FJSR3")
        AnswerSelect("FNumber", "E02")
        ' F7 opens the employee selector. The box shows the name 李四 although the pick is by
        ' number.
        PressKey(jjr, Keys.F7)
        Assert.Equal("李四", jjr.Text)
        Dim qty = Ctl(Of TextBox)(f, "txt_FQtyLP3")
        Dim ka As New KeyPressEventArgs("a"c), k5 As New KeyPressEventArgs("5"c)
        CallMethod(qty, "OnKeyPress", ka)
        CallMethod(qty, "OnKeyPress", k5)
        ' A letter is marked Handled and so rejected, while a digit passes through.
        Assert.True(ka.Handled)
        Assert.False(k5.Handled)
    End Sub

    ' ---------- the rules the tests rest on ----------

    <Fact>
    Public Sub Cancel_of_a_completion_reopens_its_start_and_redoes_the_rollup()
        Init()
        AddCompleted()
        Dim startFid = CInt(Scalar("select FID from t_gxtime where FAction=1"))
        Dim f = Open()
        ShowAll(f)
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        ' Linked by FIDWG and no longer latest, the start is not listed in the start grid.
        Assert.Equal(0, Grid(f, "vsContent").DataRowCnt)
        AnswerYes()
        Click(f, "btn_delete3")
        ' Cancelling the completion clears FIDWG to 0 and makes the start latest again, so it is
        ' listed once more.
        Assert.Equal("0|1", CStr(Scalar("select concat(FIDWG,'|',FIsLast) from t_gxtime where FID=@p0", startFid)))
        Assert.Equal(1, Grid(f, "vsContent").DataRowCnt)
        ' the step can be completed again: the detail comes back from the reopened start
        Scan(Ctl(Of TextBox)(f, "txtscan3"), "MKFL001")
        Pump(100)
        Assert.Equal(1L, CLng(Scalar("select count(*) from ICMakeFlowEntryMX")))
    End Sub

    <Fact>
    Public Sub Batch_pause_skips_a_row_no_longer_running_and_pauses_the_rest()
        Init()
        Dim stale = AddTime("MKFL001", "GX1", 1, minutesAgo:=20)
        env.oConn.ExecuteNonQuery("insert into ICMakeFlow(FBillNo,FItemID,FQtyDD,FQtyTL) values('MKFL002',0,5,5)")
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntry(FInterID,FEntryID,FItemID,FQtyJH) values(LAST_INSERT_ID(),1,@p0,5)", gx1)
        AddTime("MKFL002", "GX1", 1, minutesAgo:=15)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        Assert.Equal(2, vs.DataRowCnt)
        ' MKFL001 was paused at another station after the grid was loaded
        env.oConn.ExecuteNonQuery("update t_gxtime set FIsLast=0 where FID=@p0", stale)
        AddTime("MKFL001", "GX1", 2, minutesAgo:=5)
        Tick(vs, 1, 2)
        Click(f, "btn_BatchPause")
        ' MKFL001 has only the pause added by the test, because the batch skipped it. MKFL002 gets
        ' its own latest pause.
        Assert.Equal(1L, CLng(Scalar("select count(*) from t_gxtime where FAction=2 and FBillNo='MKFL001'")))
        Assert.Equal(1L, CLng(Scalar("select count(*) from t_gxtime where FAction=2 and FBillNo='MKFL002' and FIsLast=1")))
    End Sub

    <Fact>
    Public Sub Batch_complete_writes_the_detail_and_links_the_cycle()
        Init()
        Dim fid = AddTime("MKFL001", "GX1", 1, minutesAgo:=40)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Tick(Grid(f, "vsContent"), 1)
        Click(f, "btn_BatchCompleted")
        Dim mx = CInt(Scalar("select FID from ICMakeFlowEntryMX"))
        ' The start's FIDWG is set to the new detail's FID, and the rollup reaches 10, the sheet's
        ' quantity.
        Assert.Equal(mx, CInt(Scalar("select FIDWG from t_gxtime where FID=@p0", fid)))
        Assert.Equal(10D, CDec(Scalar("select FQtyLP from ICMakeFlowEntry where FInterID=@p0 and FEntryID=1", sheetId)))
    End Sub

    <Fact>
    Public Sub Group_update_puts_the_start_panel_group_into_every_ticked_row()
        ' The customer code is what makes btn_BatchUpdate visible.
        Init("App_PRINETO")
        Dim a = AddTime("MKFL001", "GX1", 1, minutesAgo:=40)
        env.oConn.ExecuteNonQuery("insert into ICMakeFlow(FBillNo,FItemID,FQtyDD,FQtyTL) values('MKFL002',0,5,5)")
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntry(FInterID,FEntryID,FItemID,FQtyJH) values(LAST_INSERT_ID(),1,@p0,5)", gx1)
        Dim b = AddTime("MKFL002", "GX1", 1, minutesAgo:=30)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        Assert.True(Ctl(Of Button)(f, "btn_BatchUpdate").Visible)
        Tick(vs, 1, 2)
        Ctl(Of TextBox)(f, "txt_FSubGroup1").Text = "G2"
        Click(f, "btn_BatchUpdate")
        ' Both ticked rows take G2 from the start panel's group box.
        Assert.Equal("G2,G2", CStr(Scalar("select group_concat(FSubGroup order by FID) from t_gxtime where FID in (@p0,@p1)", a, b)))
    End Sub

    <Fact>
    Public Sub Dispatch_offers_the_employee_machines_ticked_and_copies_to_those_chosen()
        Init()
        AddMachine(env, "JT3", "三号机")
        ' E01's machines are now JT2 and JT3, and neither matches the start's JT1, so no machine
        ' is refused.
        env.oConn.ExecuteNonQuery("update t_emp set FJTNumber='JT2,JT3' where FNumber='E01'")
        Dim fid = AddTime("MKFL001", "GX1", 1)
        Dim f = Open()
        Ctl(Of RadioButton)(f, "rdo_pg").Checked = True
        Pump(50)
        Dim vs = Grid(f, "vsContent")
        Dim offered As String = Nothing
        AnswerDialog(Sub(d)
                         Dim g = Ctl(Of DataGridView)(d, "grid")
                         ' The answer reads which machines the dialog ticks by itself and confirms
                         ' them without change.
                         offered = String.Join(",", g.Rows.Cast(Of DataGridViewRow).Where(Function(r) CBool(r.Cells("fsel").Value)).Select(Function(r) CStr(r.Cells("fnumber").Value)))
                         Ctl(Of Button)(d, "btnOK").PerformClick()
                     End Sub)
        ClickCell(vs, vs.GetColOrder("FStartKG") - 1, 0)
        Pump(300)
        Assert.Equal("JT2,JT3", offered)
        ' Each copy points back to the original start through FIDPG.
        Assert.Equal("JT2,JT3", CStr(Scalar("select group_concat(FJTNumber order by FJTNumber) from t_gxtime where FIDPG=@p0", fid)))
    End Sub

    <Fact>
    Public Sub Update_of_a_confirmed_completion_goes_to_its_detail_and_the_rollup()
        Init()
        Dim mx = AddCompleted()
        Dim f = Open()
        ShowAll(f)
        Dim vs3 = Grid(f, "vsContent3")
        ClickCell(vs3, vs3.GetColOrder("FBillNo") - 1, 0)
        Ctl(Of TextBox)(f, "txt_FQtyLP3").Text = "7"
        Ctl(Of TextBox)(f, "txt_FQtyBLP3").Text = "3"
        Ctl(Of TextBox)(f, "txt_FBLYY3").Text = "划伤(3)"
        Click(f, "btn_update3")
        ' The edited good and bad quantities and the reason are written to the detail, and the
        ' rollup follows with 7.
        Assert.Equal("7|3|划伤(3)", CStr(Scalar("select concat(cast(FQtyLP as signed),'|',cast(FQtyBLP as signed),'|',FBLYY) from ICMakeFlowEntryMX where FID=@p0", mx)))
        Assert.Equal(7D, CDec(Scalar("select FQtyLP from ICMakeFlowEntry where FInterID=@p0 and FEntryID=1", sheetId)))
    End Sub

    <Fact>
    Public Sub Batch_confirm_of_the_leader_writes_the_detail_of_unconfirmed_completions()
        Init()
        ' With this option on, completions are waiting to be confirmed before any detail is
        ' written.
        env.oDictSysICProp("FGxTimeCompletedConfirm") = "1"
        ' This links E02 under E01 as the leader, by E01's FItemID in FEmpIDGL and E02's in
        ' FEmpID.
        env.oConn.ExecuteNonQuery("insert into t_EmpLink(FEmpIDGL,FEmpID) select a.FItemID,b.FItemID from t_emp a, t_emp b where a.FNumber='E01' and b.FNumber='E02'")
        AddTime("MKFL001", "GX1", 1, emp:="E02", minutesAgo:=60, isLast:=0)
        AddTime("MKFL001", "GX1", 3, emp:="E02", minutesAgo:=10)
        Dim f = Open()
        ' Checking the box asks for a login; the answer is armed before the check is set.
        AnswerDialog(Sub(d)
                         Ctl(Of TextBox)(d, "txtUser").Text = "administrator"
                         Ctl(Of Button)(d, "btnOK").PerformClick()
                     End Sub)
        Ctl(Of CheckBox)(f, "chk_rightBatch").Checked = True
        Pump(100)
        ShowAll(f)
        Dim vs3 = Grid(f, "vsContent3")
        Assert.Equal(1, vs3.DataRowCnt)
        Tick(vs3, 1)
        Click(f, "btn_BatchSubmitMX")
        Dim mx = CInt(Scalar("select FID from ICMakeFlowEntryMX where FItemIDNumber='GX1'"))
        Assert.Equal(10D, CDec(Scalar("select FQtyLP from ICMakeFlowEntryMX where FID=@p0", mx)))
        ' Confirming writes one detail with 10 good pieces and links both the start and the
        ' completion to it.
        Assert.Equal(2L, CLng(Scalar("select count(*) from t_gxtime where FIDWG=@p0", mx)))
    End Sub

    <Fact>
    Public Sub Batch_start_asks_the_customer_preset_and_a_cancel_starts_nothing()
        Init("App_PRINETO")
        AddTime("MKFL001", "GX1", 2, minutesAgo:=5)
        Dim f = Open()
        ShowAll(f)
        Dim vs2 = Grid(f, "vsContent2")
        Tick(vs2, 1)
        Dim dialog As String = Nothing
        AnswerDialog(Sub(d)
                         dialog = d.GetType.Name
                         d.DialogResult = DialogResult.Cancel
                     End Sub)
        ' With the customer code, batch start first asks in FrmBatchInput; cancelling it writes no
        ' start, and only the pause remains.
        Click(f, "btn_BatchStart")
        Pump(100)
        Assert.Equal("FrmBatchInput", dialog)
        Assert.Equal(0L, CLng(Scalar("select count(*) from t_gxtime where FAction=1")))
    End Sub

    <Fact>
    Public Sub Preview_print_of_the_complete_grid_keys_its_ticked_rows()
        Init()
        AddCompleted()
        Dim fid = CInt(Scalar("select FID from t_gxtime where FAction=3"))
        Dim f = Open()
        ShowAll(f)
        Tick(Grid(f, "vsContent3"), 1)
        Click(f, "btn_print3")
        ' Printing records the ticked completion's t_gxtime FID in the filter table.
        Assert.Equal(CLng(fid), CLng(Scalar("select FID from t_rptnotefilter")))
    End Sub

    <Fact>
    Public Sub Defect_reason_picker_sums_the_quantities_of_the_reasons_chosen()
        Init()
        ' The reasons are t_itemwb rows hung on the step's class-4 t_item row with FDetail 1.
        env.oConn.ExecuteNonQuery("insert into t_item(FItemClassID,FNumber,FName,FDetail) values(4,'GX1','车',1)")
        env.oConn.ExecuteNonQuery("insert into t_itemwb(FItemID,FItemClassID,FName) select FItemID,4,'划伤' from t_item where FNumber='GX1' and FItemClassID=4 and FDetail=1")
        env.oConn.ExecuteNonQuery("insert into t_itemwb(FItemID,FItemClassID,FName) select FItemID,4,'变形' from t_item where FNumber='GX1' and FItemClassID=4 and FDetail=1")
        Dim f = Open()
        Ctl(Of TextBox)(f, "txt_FGXCode3").Text = "GX1"
        AnswerDialog(Sub(d)
                         Dim g = Ctl(Of DataGridView)(d, "grid")
                         ' Rows 0 and 1 get quantities 2 and 3 and are ticked before OK.
                         g.Rows(0).Cells("FQty").Value = "2" : g.Rows(0).Cells("FSel").Value = True
                         g.Rows(1).Cells("FQty").Value = "3" : g.Rows(1).Cells("FSel").Value = True
                         Ctl(Of Button)(d, "btnOK").PerformClick()
                     End Sub)
        CallMethod(Ctl(Of TextBox)(f, "txt_FBLYY3"), "OnDoubleClick", EventArgs.Empty)
        Pump(50)
        Assert.Equal("划伤(2),变形(3)", Ctl(Of TextBox)(f, "txt_FBLYY3").Text)
        ' The reasons are joined as name(qty), and the bad quantity is their sum, 2+3=5.
        Assert.Equal("5", Ctl(Of TextBox)(f, "txt_FQtyBLP3").Text)
    End Sub

End Class
