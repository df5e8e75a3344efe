' Piece-work form frmBillJXCEntryDTJJ, opened as the host opens it: PrileRia.Rpt28503.
' Rows of ICMakeFlowEntryMX are assigned to a worker by name (FEntryText2); FDateSt / FDateEd mark
' the start and the completion.
Public Class JjTests
    Implements IDisposable

    Private ReadOnly env As BFO.Env
    ''' <summary>
    ''' FInterID of the flow card made by the last AddRow that was given a bill number. A call with
    ''' an empty bill number adds its row to this card, so the first AddRow of each test must pass a
    ''' bill number.
    ''' </summary>
    Private sheet As Integer

    Public Sub New()
        env = HostEnvironment()
        ' Every test starts from cleared data with employee E01. Open scans E01 by default, and
        ' the form matches rows to that employee by name.
        Data.Clean(env)
        AddEmp(env, "E01", "张三")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the class instance after each test, so CloseAll runs once per test.
        CloseAll()
    End Sub

    ''' <summary>A piece-work row of step stepNo for empName; a bill number starts a new flow card dated today.</summary>
    Private Function AddRow(billNo As String, stepNo As String, empName As String, Optional st As Object = Nothing, Optional ed As Object = Nothing) As Integer
        If billNo <> "" Then
            ' Creates the flow card with product CP-<bill> / 产品<bill> and keeps its FInterID in
            ' sheet for the rows that follow.
            sheet = AddSheet(env, billNo, AddItem(env, "CP-" & billNo, "产品" & billNo), 10)
            ' Dates the card today so the form's default date filter lists it.
            ' Date_filter_hides_a_sheet_dated_outside_the_range_until_it_is_switched_off shows
            ' that a card dated 30 days back is hidden.
            env.oConn.ExecuteNonQuery("update ICMakeFlow set FDate=CURDATE(), FDateJH=CURDATE() where FInterID=@p0", sheet)
        End If
        ' FEntryText1 is always 'JT1', which the completion test expects back as FJTNumber in
        ' t_gxtime. Leaving st and ed as Nothing stores null dates, so the row is not started.
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FItemIDNumber,FItemIDName,FEntryText1,FEntryText2,FDateSt,FDateEd) values(@p0,@p1,@p2,'JT1',@p3,@p4,@p5)",
                                  sheet, stepNo, "工序" & stepNo, empName, st, ed)
        ' LAST_INSERT_ID is scoped to the connection, so it must be read on the same oConn that
        ' ran the insert. The value is the row's FID, which later queries use as the key.
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    ''' <summary>Opens the form through the entry class and sets the employee E01 in the code box.</summary>
    Private Function Open(Optional withEmp As Boolean = True) As Form
        ' Opens the form the way the host does, through the entry class name, then lets the
        ' message loop run so the form can load its lists.
        Host.HostEnv.CreateEntry("PrileRia.Rpt28503").Show(env)
        Pump(100)
        ' Last picks the newest instance if an earlier form of the same type is still open.
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTJJ")
        ' Passing False leaves the code box empty, so a test can choose the employee through the
        ' F7 picker instead.
        If withEmp Then Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Return f
    End Function

    Private Shared Function Grid(f As Form, name As String) As DataGridView
        Return Ctl(Of DataGridView)(f, name)
    End Function

    Private Shared Function ColIndex(g As DataGridView, field As String) As Integer
        ' Matches on either DataPropertyName or Name, so bound columns and unbound ones such as
        ' FSel are both found. First throws when the field is absent, which fails the test.
        Return g.Columns.Cast(Of DataGridViewColumn).First(Function(x) x.DataPropertyName = field OrElse x.Name = field).Index
    End Function

    ''' <summary>The values of one field in a grid, top to bottom.</summary>
    Private Shared Function Column(g As DataGridView, field As String) As String()
        Dim c = ColIndex(g, field)
        ' Convert.ToString turns Nothing and DBNull into an empty string, so null cells compare as
        ' "".
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(c).Value)).ToArray()
    End Function

    ''' <summary>A user's click on a data row: the cell becomes current and the grid raises Click.</summary>
    Private Shared Sub ClickRow(g As DataGridView, row As Integer)
        ' The first visible column is used because a hidden column's cell cannot become the
        ' current cell.
        ClickCell(g, g.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.Visible).Index, row)
        ' Making a cell current does not raise Click, and the form reacts to Click; the tests
        ' depend on that reaction, for example to fill the detail grid. So OnClick is raised
        ' explicitly.
        CallMethod(g, "OnClick", EventArgs.Empty)
        Pump(20)
    End Sub

    ''' <summary>Clicks an item of the 设置 drop-down as a user does: the item's Click, then the drop-down's ItemClicked.</summary>
    Private Shared Sub ClickListSet(f As Form, name As String)
        Dim item = CType(Tool(f, "mnulistset"), ToolStripDropDownButton).DropDownItems(name)
        ' PerformClick raises only the item's own Click. OnItemClicked on the owner is raised as
        ' well, so handlers on either side run.
        item.PerformClick()
        CallMethod(item.Owner, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
        Pump(20)
    End Sub

    Private Shared Sub AnswerSaveDialog(path As String)
        ' The handler must be registered before the action that shows the dialog, as at the export
        ' step.
        AnswerDialog(Sub(dlg)
                         ' The file-name box is the combo box with the DropDown style. The button
                         ' is matched on English or Chinese text, so this works under either UI
                         ' language.
                         AllControls(dlg).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                         AllControls(dlg).OfType(Of Button)().First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("保存")).PerformClick()
                     End Sub)
    End Sub

    Private Function Db(sql As String, ParamArray args As Object()) As Object
        ' Runs on the same connection the form and AddRow use; arguments bind to @p0, @p1 and so
        ' on, in order.
        Return env.oConn.ExecuteScalar(sql, args)
    End Function

    <Fact>
    Public Sub Employee_lists_and_detail_of_the_clicked_sheet()
        ' A card LC001 with an unstarted GX1 and a started GX2 for E01's name, plus GX3 on the
        ' same card for another worker.
        AddRow("LC001", "GX1", "张三")
        AddRow("", "GX2", "张三", Now)
        AddRow("", "GX3", "李四")
        Dim f = Open()
        Assert.Equal("张三", Ctl(Of Label)(f, "lbl_EmpName").Text)
        ' The upper lists hold only the scanned employee's rows, so GX3 appears in neither list.
        Assert.Equal({"GX1"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))
        Assert.Equal({"GX2"}, Column(Grid(f, "vsContentStarted"), "FItemIDNumber"))
        ClickRow(Grid(f, "vsContentStarted"), 0)
        ' The detail grid shows every step of the clicked card, whatever worker each step belongs
        ' to.
        Assert.Equal({"GX1", "GX2", "GX3"}, Column(Grid(f, "vsContent"), "FItemIDNumber"))
        Assert.StartsWith("LC001", Ctl(Of Label)(f, "lbl_FBillNo").Text)
    End Sub

    <Fact>
    Public Sub Start_complete_with_quantities_and_clear()
        Dim id = AddRow("LC001", "GX1", "张三")
        Dim f = Open()
        ClickRow(Grid(f, "vsContentNotStart"), 0)
        ' Starting sets FDateSt and logs a t_gxtime row with FAction=1 for E01, LC001 and GX1. The
        ' row then leaves the not-started list.
        Ctl(Of Button)(f, "btn_start").PerformClick()
        Pump(50)
        Assert.NotNull(Db("select FDateSt from ICMakeFlowEntryMX where FID=@p0", id))
        Assert.Equal(1, CInt(Db("select count(*) from t_gxtime where FIDWG=@p0 and FAction=1 and FEmpCode='E01' and FBillNo='LC001' and FGXCode='GX1'", id)))
        Assert.Empty(Column(Grid(f, "vsContentNotStart"), "FID"))

        Dim started = Grid(f, "vsContentStarted")
        ClickRow(started, 0)
        ' Enters 8 good pieces, 2 defective and one reason, then completes the step.
        Ctl(Of TextBox)(f, "txt_FQtyLP").Text = "8"
        Ctl(Of TextBox)(f, "txt_FQtyBLP").Text = "2"
        Ctl(Of TextBox)(f, "txt_FBLYY").Text = "划伤(2)"
        Ctl(Of Button)(f, "btn_update").PerformClick()
        Pump(50)
        ' round() lets the decimal quantities compare as integers. "FDateEd is not null" yields 1
        ' once the step is completed.
        Assert.Equal("8|2|划伤(2)|1", CStr(Db("select concat(round(FQtyLP),'|',round(FQtyBLP),'|',FBLYY,'|',FDateEd is not null) from ICMakeFlowEntryMX where FID=@p0", id)))
        ' Completion logs FAction=3 and carries the 'JT1' that AddRow stored in FEntryText1.
        Assert.Equal(1, CInt(Db("select count(*) from t_gxtime where FIDWG=@p0 and FAction=3 and FGXCode='GX1' and FJTNumber='JT1'", id)))
        ' The default started list excludes completed rows.
        Assert.Empty(Column(started, "FID"))

        ' Switches the started list to completed rows, so the completed step can be picked and
        ' cleared.
        Ctl(Of RadioButton)(f, "rdoStartComplete").Checked = True
        Pump(20)
        ClickRow(started, 0)
        Ctl(Of Button)(f, "btn_delete").PerformClick()
        Pump(50)
        ' After the clear, no row with this FID has FDateEd set.
        Assert.Equal(0, CInt(Db("select count(*) from ICMakeFlowEntryMX where FID=@p0 and FDateEd is not null", id)))
    End Sub

    <Fact>
    Public Sub Export_grid_settings_and_template_print()
        Dim id = AddRow("LC001", "GX1", "张三")
        Dim f = Open()
        ClickRow(Grid(f, "vsContentNotStart"), 0)
        Dim detail = Grid(f, "vsContent")
        ClickRow(detail, 0)
        ' The old export is deleted first, so the assertion can only pass on this run's file.
        Dim csv = IO.Path.Combine(IO.Path.GetTempPath(), "jj9_export.csv")
        If IO.File.Exists(csv) Then IO.File.Delete(csv)
        AnswerSaveDialog(csv)
        ClickTool(f, "mnuexport")
        Assert.Contains("GX1", IO.File.ReadAllText(csv))

        Dim settings = ""
        ' Captures the settings dialog's title and cancels it, so no grid setting is changed.
        AnswerDialog(Sub(dlg)
                         settings = dlg.Text
                         dlg.DialogResult = DialogResult.Cancel
                     End Sub)
        ClickListSet(f, "mnugridset")
        Assert.NotEqual("", settings)

        ' Ticking FSel marks the row for printing. t_rptnotefilter must then hold exactly that FID
        ' under FFlag 28503.
        detail.Rows(0).Cells(ColIndex(detail, "FSel")).Value = True
        ClickListSet(f, "mnunote")
        Assert.Equal(CStr(id), CStr(Db("select group_concat(FID) from t_rptnotefilter where FFlag=28503")))
    End Sub

    ' ---- rules

    <Fact>
    Public Sub Export_is_refused_to_a_user_without_the_right()
        AddRow("LC001", "GX1", "张三")
        ' FSystem 0 is set on the user, and that user is made current before the form opens.
        env.oConn.ExecuteNonQuery("insert into t_user(FName,FSystem) values('op',0)")
        env.CurrentUser = BFO.Tbl.T_User.Load(env.oConn, "op")
        Dim f = Open()
        ClickRow(Grid(f, "vsContentNotStart"), 0)
        Dim shown = ""
        ' Records the message box title and closes it. The expected title is 权限.
        AnswerDialog(Sub(dlg)
                         shown = dlg.Text
                         dlg.Close()
                     End Sub)
        ClickTool(f, "mnuexport")
        Assert.Equal("权限", shown)
    End Sub

    <Fact>
    Public Sub Each_list_shows_the_rows_of_its_dates_for_the_employee_by_name()
        ' For E01's name: GX1 not started, GX2 started, GX3 started and completed. GX4 and GX5
        ' belong to another worker and must not appear.
        AddRow("LC001", "GX1", "张三")
        AddRow("", "GX2", "张三", Now.AddHours(-2))
        AddRow("", "GX3", "张三", Now.AddHours(-3), Now.AddHours(-1))
        AddRow("", "GX4", "李四")
        AddRow("", "GX5", "李四", Now)
        Dim f = Open()
        Dim started = Grid(f, "vsContentStarted")
        Assert.Equal({"GX1"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))
        Assert.Equal({"GX2"}, Column(started, "FItemIDNumber"))
        ClickRow(started, 0)
        ' btn_update is enabled for a started row (GX2) and disabled once a completed row (GX3) is
        ' selected.
        Assert.True(Ctl(Of Button)(f, "btn_update").Enabled)

        Ctl(Of RadioButton)(f, "rdoStartComplete").Checked = True
        Pump(20)
        Assert.Equal({"GX3"}, Column(started, "FItemIDNumber"))
        ClickRow(started, 0)
        Assert.False(Ctl(Of Button)(f, "btn_update").Enabled)
    End Sub

    <Fact>
    Public Sub Clear_of_a_start_undoes_both_dates_and_clear_of_a_completion_only_the_completion()
        Dim a = AddRow("LC001", "GX1", "张三", Now.AddHours(-2))
        Dim b = AddRow("", "GX2", "张三", Now.AddHours(-3), Now.AddHours(-1))
        ' Start logs (FAction 1) are written for both rows, and a completion log (FAction 3) for b
        ' only.
        For Each row In {a, b}
            env.oConn.ExecuteNonQuery("insert into t_gxtime(FIDWG,FBillNo,FEmpCode,FAction,FActionTime) values(@p0,'LC001','E01',1,NOW())", row)
        Next
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FIDWG,FBillNo,FEmpCode,FAction,FActionTime) values(@p0,'LC001','E01',3,NOW())", b)
        Dim f = Open()
        ' The default started view shows only a, because b is completed.
        ClickRow(Grid(f, "vsContentStarted"), 0)
        Ctl(Of Button)(f, "btn_delete").PerformClick()
        Pump(50)
        ' "1|1|0": clearing a started row nulls both dates and deletes all of its t_gxtime rows,
        ' so GX1 returns to the not-started list.
        Assert.Equal("1|1|0", CStr(Db("select concat(FDateSt is null,'|',FDateEd is null,'|',(select count(*) from t_gxtime where FIDWG=@p0)) from ICMakeFlowEntryMX where FID=@p0", a)))
        Assert.Equal({"GX1"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))

        ' In the completed view the clear acts on b.
        Ctl(Of RadioButton)(f, "rdoStartComplete").Checked = True
        Pump(20)
        ClickRow(Grid(f, "vsContentStarted"), 0)
        Ctl(Of Button)(f, "btn_delete").PerformClick()
        Pump(50)
        ' "0|1|1": FDateSt is kept, FDateEd is nulled, and only the FAction 1 log remains. b now
        ' appears among the started rows under rdoStarting.
        Assert.Equal("0|1|1", CStr(Db("select concat(FDateSt is null,'|',FDateEd is null,'|',(select group_concat(FAction) from t_gxtime where FIDWG=@p0)) from ICMakeFlowEntryMX where FID=@p0", b)))
        Assert.Empty(Column(Grid(f, "vsContentStarted"), "FID"))
        Ctl(Of RadioButton)(f, "rdoStarting").Checked = True
        Pump(20)
        Assert.Equal({"GX2"}, Column(Grid(f, "vsContentStarted"), "FItemIDNumber"))
    End Sub

    <Fact>
    Public Sub Defect_reasons_picked_move_pieces_from_good_to_defective_and_are_saved_on_completion()
        Dim id = AddRow("LC001", "GX1", "张三", Now.AddHours(-1))
        ' A class 4 t_item whose FNumber equals the step number GX1. Its t_itemwb rows are the
        ' defect reasons that the picker lists.
        env.oConn.ExecuteNonQuery("insert into t_item(FItemClassID,FNumber,FName,FDetail) values(4,'GX1','工序GX1',1)")
        Dim stepItem = CInt(Db("select LAST_INSERT_ID()"))
        env.oConn.ExecuteNonQuery("insert into t_itemwb(FItemID,FItemClassID,FName) values(@p0,4,'划伤'),(@p0,4,'脏污')", stepItem)
        Dim f = Open()
        ClickRow(Grid(f, "vsContentStarted"), 0)
        Ctl(Of TextBox)(f, "txt_FQtyLP").Text = "10"
        ' In the picker, the first reason gets 2 pieces and the second gets 1, both ticked, then
        ' OK.
        AnswerDialog(Sub(dlg)
                         Dim dt = CType(AllControls(dlg).OfType(Of DataGridView)().First().DataSource, DataTable)
                         dt.Rows(0)("FQty") = "2" : dt.Rows(0)("FSel") = True
                         dt.Rows(1)("FQty") = "1" : dt.Rows(1)("FSel") = True
                         AllControls(dlg).OfType(Of Button)().First(Function(b) b.Name = "btnOK").PerformClick()
                     End Sub)
        PressKey(Ctl(Of TextBox)(f, "txt_FBLYY"), Keys.F7)
        ' Worked through: 2 + 1 = 3 defective, and good goes from 10 to 10 - 3 = 7. The reasons
        ' read "name(qty)" joined by commas, and completion saves the same values.
        Assert.Equal("划伤(2),脏污(1)|3|7", Ctl(Of TextBox)(f, "txt_FBLYY").Text & "|" & Ctl(Of TextBox)(f, "txt_FQtyBLP").Text & "|" & Ctl(Of TextBox)(f, "txt_FQtyLP").Text)
        Ctl(Of Button)(f, "btn_update").PerformClick()
        Pump(50)
        Assert.Equal("7|3|划伤(2),脏污(1)", CStr(Db("select concat(round(FQtyLP),'|',round(FQtyBLP),'|',FBLYY) from ICMakeFlowEntryMX where FID=@p0", id)))
    End Sub

    <Fact>
    Public Sub Keyword_search_finds_the_upper_rows_by_their_own_columns()
        AddRow("LC001", "GX1", "张三")
        AddRow("LC002", "GX2", "张三")
        Dim f = Open()
        ' 产品LC002 is the product name of the second card, an upper-row column, so the search
        ' leaves only GX2.
        Scan(Ctl(Of TextBox)(f, "txtss"), "产品LC002")
        Assert.Equal({"GX2"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))
    End Sub

    <Fact>
    Public Sub Date_filter_hides_a_sheet_dated_outside_the_range_until_it_is_switched_off()
        AddRow("LC001", "GX1", "张三")
        AddRow("LC002", "GX2", "张三")
        ' Moves LC002 back 30 days, out of the default range.
        env.oConn.ExecuteNonQuery("update ICMakeFlow set FDate=CURDATE()-INTERVAL 30 DAY, FDateJH=CURDATE()-INTERVAL 30 DAY where FBillNo='LC002'")
        Dim f = Open()
        Assert.Equal({"GX1"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))
        Ctl(Of CheckBox)(f, "chkusedate").Checked = False
        Pump(20)
        ' The order is not asserted, so the values are sorted before comparing.
        Assert.Equal({"GX1", "GX2"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber").OrderBy(Function(x) x).ToArray)
    End Sub

    <Fact>
    Public Sub Employee_comes_from_the_picker_and_an_unknown_code_keeps_the_previous_one()
        AddEmp(env, "E02", "李四")
        AddRow("LC001", "GX1", "张三")
        AddRow("", "GX2", "李四")
        Dim f = Open(False)
        Dim box = Ctl(Of TextBox)(f, "txtEmpCode")
        AnswerDialog(Sub(dlg)
                         Dim g = AllControls(dlg).OfType(Of DataGridView)().First()
                         ' Picks the row whose first cell is E02. The lists then follow E02's
                         ' name.
                         g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) Convert.ToString(r.Cells(0).Value) = "E02").Cells(0)
                         AllControls(dlg).OfType(Of Button)().First(Function(b) b.Name = "btnOK").PerformClick()
                     End Sub)
        PressKey(box, Keys.F7)
        Assert.Equal("E02", box.Text)
        Assert.Equal({"GX2"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))

        ' An unknown code shows the message in the name label and leaves the lists on E02.
        Scan(box, "E99")
        Assert.Equal("职员代码[E99]不存在", Ctl(Of Label)(f, "lbl_EmpName").Text)
        Assert.Equal({"GX2"}, Column(Grid(f, "vsContentNotStart"), "FItemIDNumber"))
    End Sub

    <Fact>
    Public Sub Split_printing_keys_one_label_per_good_piece()
        Dim id = AddRow("LC001", "GX1", "张三", Now.AddHours(-1))
        Dim f = Open()
        Dim started = Grid(f, "vsContentStarted")
        ClickRow(started, 0)
        Ctl(Of TextBox)(f, "txt_FQtyLP").Text = "3"
        Ctl(Of Button)(f, "btn_update").PerformClick()
        Pump(50)
        Dim detail = Grid(f, "vsContent")
        ClickRow(detail, 0)
        detail.Rows(0).Cells(ColIndex(detail, "FSel")).Value = True
        Dim split = CType(CType(Tool(f, "mnulistset"), ToolStripDropDownButton).DropDownItems("mnuPrintSplit"), ToolStripMenuItem)
        ' Clicked only when unchecked, so split printing ends up on.
        If Not split.Checked Then split.PerformClick()
        Try
            ClickListSet(f, "mnunoteset")
            ' With 3 good pieces, split printing writes one t_rptnotefilter row per piece, with
            ' FInt2 numbered 1, 2 and 3.
            Assert.Equal("1,2,3", CStr(Db("select group_concat(FInt2 order by FInt2) from t_rptnotefilter where FFlag=28503 and FID=@p0", id)))
        Finally
            ' Reset in Finally, so a failed assertion still turns split printing back off.
            split.Checked = False
        End Try
    End Sub

    <Fact>
    Public Sub Upper_lists_keep_the_formats_of_their_own_columns_on_refresh()
        AddRow("LC001", "GX1", "张三")
        ' Column titles and formats come from the local PrileRia.db, keyed by FRepKey and
        ' FRepPage.
        Dim loc = BFO.DBUtil.GetMDBConn("PrileRia.db")
        Const Fmt = "update T_TblListTitle set FRepFormat=@p0 where FRepKey='28503' and FRepPage=@p1 and FRepFld='FQtyLP'"
        Try
            ' Gives FQtyLP a different format on page 2 than on page 0 (the detail page, as the
            ' next test uses it). The upper list must show page 2's "0.0".
            loc.ExecuteNonQuery(Fmt, "0.0", 2)
            loc.ExecuteNonQuery(Fmt, "0.00", 0)
            Dim f = Open()
            Dim upper = Grid(f, "vsContentNotStart")
            Assert.Equal("0.0", CStr(upper.Rows(0).Cells(ColIndex(upper, "FQtyLP")).FormattedValue))
        Finally
            ' Both formats are set back to null afterwards.
            loc.ExecuteNonQuery(Fmt, Nothing, 2)
            loc.ExecuteNonQuery(Fmt, Nothing, 0)
        End Try
    End Sub

    <Fact>
    Public Sub Detail_column_width_and_order_are_saved_and_a_header_double_click_sorts()
        ' Steps are inserted in the order GX2, GX1, GX3, so an unsorted grid shows that order.
        AddRow("LC001", "GX2", "张三")
        AddRow("", "GX1", "张三")
        AddRow("", "GX3", "张三")
        Dim f = Open()
        ClickRow(Grid(f, "vsContentNotStart"), 0)
        Dim detail = Grid(f, "vsContent")
        Dim col = detail.Columns(ColIndex(detail, "FItemIDName"))
        Dim loc = BFO.DBUtil.GetMDBConn("PrileRia.db")
        Const Titles = "select FRepFld,FRepWid,FRepIndex from T_TblListTitle where FRepKey='28503' and FRepPage=0"
        ' Snapshots every page-0 title row so widths and positions can be restored afterwards.
        Dim old = loc.ExecuteTable(Titles)
        Try
            col.Width = 150
            col.DisplayIndex = 1
            Pump(20)
            Dim saved = loc.ExecuteTable(Titles & " and FRepFld='FItemIDName'").Rows(0)
            ' The width is stored as pixels times 15: 150 becomes 2250. FRepIndex is one-based, so
            ' DisplayIndex 1 is stored as 2.
            Assert.Equal(150 * 15, CInt(saved("FRepWid")))
            Assert.Equal(col.DisplayIndex + 1, CInt(saved("FRepIndex")))
        Finally
            For Each r As DataRow In old.Rows
                loc.ExecuteNonQuery("update T_TblListTitle set FRepWid=@p0,FRepIndex=@p1 where FRepKey='28503' and FRepPage=0 and FRepFld=@p2", r("FRepWid"), r("FRepIndex"), r("FRepFld"))
            Next
        End Try

        Assert.Equal({"GX2", "GX1", "GX3"}, Column(detail, "FItemIDNumber"))
        ' Clicking the header (row -1) of FItemIDNumber sorts the detail rows ascending.
        ClickCell(detail, ColIndex(detail, "FItemIDNumber"), -1, True)
        Assert.Equal({"GX1", "GX2", "GX3"}, Column(detail, "FItemIDNumber"))
    End Sub

End Class
