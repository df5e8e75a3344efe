' Scan form frmBillJXCEntryDTZT, its menu, opened as the host opens it:
' PrileRia.Rpt28501. Rows are put into t_gxtime / ICMakeFlowEntryMX directly; the scan flow is not needed.
Public Class ZtMenuTests
    Implements IDisposable

    ''' <summary>
    ''' Host environment returned by HostEnvironment and set by Init; every helper that uses
    ''' env.oConn needs Init to have run first, which is why Dispose checks it for Nothing.
    ''' </summary>
    Private env As BFO.Env
    ''' <summary>
    ''' FInterID of flow card LC001 as returned by AddSheet; AddMx and AddBox write it into their
    ''' rows so details and lot rows belong to that card.
    ''' </summary>
    Private sheet As Integer

    ''' <summary>
    ''' xUnit disposes each test's instance, so forms are closed and access rows other than those of
    ''' FUserID 16394 are removed; a right granted in one test cannot reach the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        If env IsNot Nothing Then env.oConn.ExecuteNonQuery("delete from t_accesscontrol where FUserID<>16394")
    End Sub

    ''' <summary>A clean database with employee E01, step GX1 and flow card LC001 (10 pieces); extra steps (number, name) join the card.</summary>
    Private Sub Init()
        ' No customer and no extra steps, so the card has only step GX1.
        Init(Nothing)
    End Sub

    ''' <summary>
    ''' Extra steps come in pairs (number, name); the loop stops at Length-2 with Step 2, so an odd
    ''' last element is ignored. With "BZ","包装","RK","入库" it runs for i=0 and i=2, and ids holds
    ''' GX1, BZ, RK in that order.
    ''' </summary>
    Private Sub Init(customer As String, ParamArray steps As String())
        env = HostEnvironment(customer)
        Data.Clean(env)
        ' Access rows are cleared with the same filter as in Dispose, so the test starts with no
        ' rights left behind.
        env.oConn.ExecuteNonQuery("delete from t_accesscontrol where FUserID<>16394")
        AddEmp(env, "E01", "张三")
        Dim ids As New List(Of Integer) From {AddStep(env, "GX1", "车")}
        For i = 0 To steps.Length - 2 Step 2
            ids.Add(AddStep(env, steps(i), steps(i + 1)))
        Next
        ' Card LC001 for item CP1 with quantity 10, on every step collected in ids.
        sheet = AddSheet(env, "LC001", AddItem(env, "CP1", "产品"), 10, ids.ToArray)
    End Sub

    ''' <summary>The form as the host opens it, all completion states listed, with employee E01 entered.</summary>
    Private Function Open() As Form
        ' Pump lets the message loop run so the newly shown form is listed in
        ' Application.OpenForms before it is looked up.
        Host.HostEnv.CreateEntry("PrileRia.Rpt28501").Show(env)
        Pump(100)
        ' Last takes the newest instance of the form, which matters when a test opens it a second
        ' time.
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = "frmBillJXCEntryDTZT")
        ' The completion-state filter comes back from the last session (the registry); all rows are wanted.
        Ctl(Of ComboBox)(f, "cmb_wgzt").SelectedIndex = 0
        ' Rows inserted by AddTime are all for employee E01, so this is the employee the form must
        ' show them for.
        Scan(Ctl(Of TextBox)(f, "txtEmpCode"), "E01")
        Return f
    End Function

    ''' <summary>All three grids reloaded, as after a scan (RefreshData with no state).</summary>
    Private Shared Sub ReloadAll(f As Form)
        ' RefreshData is reached through CallMethod; its argument is EGxState value 0, built with
        ' Enum.ToObject from the type found by name in the form's own assembly.
        CallMethod(f, "RefreshData", [Enum].ToObject(f.GetType.Assembly.GetType("PrileRia.EGxState"), 0))
        Pump(50)
    End Sub

    ''' <summary>A t_gxtime row of LC001 (1 start, planned unless told, 2 pause, 3 complete) by E01, minutesAgo before now; returns its FID.</summary>
    Private Function AddTime(gx As String, action As Integer, Optional fidwg As Integer = 0, Optional minutesAgo As Integer = 30,
                             Optional box As String = Nothing, Optional serial As String = Nothing, Optional planned As Boolean = True) As Integer
        ' The row's time is now minus minutesAgo.
        Dim t = Now.AddMinutes(-minutesAgo)
        ' Drops the part below a second, e.g. 10:15:42.378 becomes 10:15:42.000, so times are
        ' whole seconds and gaps between rows are exact minutes.
        t = t.AddTicks(-(t.Ticks Mod TimeSpan.TicksPerSecond))
        ' FFPType is 1 and FFPTime equals the action time only for a planned start (action 1);
        ' every other row gets 0 and NULL. Box goes to FSeqNoX and serial to FXLH.
        env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FJTNumber,FAction,FActionTime,FIsLast,FIDWG,FFPType,FFPTime,FQtyJH,FSeqNoX,FXLH) " &
                                  "values('LC001','E01',@p0,'JT1',@p1,@p2,1,@p3,@p4,@p5,10,@p6,@p7)",
                                  gx, action, t, fidwg, If(action = 1 And planned, 1, 0), If(action = 1 And planned, CType(t, Object), DBNull.Value), box, serial)
        ' LAST_INSERT_ID is read on the same connection, giving the auto-increment FID of the row
        ' just inserted.
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    ''' <summary>A completion detail (ICMakeFlowEntryMX) of LC001 with good quantity qty; returns its FID.</summary>
    Private Function AddMx(gx As String, qty As Double, Optional hours As Double = 0) As Integer
        ' FEntryID is always 1; the good quantity goes to FQtyLP and the hours to FHourSJ.
        env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FEntryID,FItemIDNumber,FQtyLP,FHourSJ) values(@p0,1,@p1,@p2,@p3)", sheet, gx, qty, hours)
        Return CInt(env.oConn.ExecuteScalar("select LAST_INSERT_ID()"))
    End Function

    Private Function Scalar(sql As String, ParamArray args As Object()) As Object
        Return env.oConn.ExecuteScalar(sql, args)
    End Function

    ''' <summary>
    ''' The whole result is loaded into a DataTable, and the command and reader are disposed before
    ''' it is returned.
    ''' </summary>
    Private Function Table(sql As String, ParamArray args As Object()) As DataTable
        Dim dt As New DataTable
        Using cmd = env.oConn.CreateCommand(sql, args), rd = cmd.ExecuteReader()
            dt.Load(rd)
        End Using
        Return dt
    End Function

    Private Shared Function Grid(f As Form, name As String) As DataGridView
        Return Ctl(Of DataGridView)(f, name)
    End Function

    Private Shared Function Column(g As DataGridView, field As String) As List(Of String)
        Dim c = g.Columns(field)
        ' Cell values of one column in display order as strings, skipping the new-row placeholder;
        ' a null cell becomes "" through Convert.ToString.
        Return g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) Convert.ToString(r.Cells(c.Index).Value)).ToList()
    End Function

    ''' <summary>Ticks the 选择 box of grid rows (0-based) as a user does.</summary>
    Private Shared Sub Tick(g As DataGridView, ParamArray rows As Integer())
        For Each r In rows
            ' The cell is clicked rather than set, so the form's own click handling ticks the box.
            ClickCell(g, g.Columns("FSel").Index, r)
        Next
    End Sub

    ''' <summary>Answers the next modal box (message box or dialog) with result; its title goes to seen.</summary>
    Private Shared Sub AnswerBox(result As DialogResult, Optional seen As List(Of String) = Nothing, Optional count As Integer = 1)
        ' With count > 1 the handler registers the answer for the following box before setting
        ' this one's result. For count 2 the first title is recorded, the second box is already
        ' armed, the first closes with result, then the second gets the same result.
        AnswerDialog(Sub(dlg)
                         If seen IsNot Nothing Then seen.Add(dlg.Text)
                         If count > 1 Then AnswerBox(result, seen, count - 1)
                         dlg.DialogResult = result
                     End Sub)
    End Sub

    ''' <summary>Answers the next save-file dialog with a path.</summary>
    Private Shared Sub AnswerSaveDialog(path As String)
        AnswerDialog(Sub(dlg)
                         ' The file name field is taken as the first editable (DropDown) combo
                         ' box, and the button is matched on English or Chinese text.
                         Dim box = AllControls(dlg).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                         box.Text = path
                         AllControls(dlg).OfType(Of Button)().First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("保存")).PerformClick()
                     End Sub)
    End Sub

    ''' <summary>The lines the host log got since mark (its length before).</summary>
    Private Shared Function LogSince(mark As Long) As String
        ' A missing log counts as empty. A mark past the end is clamped: mark 500 with a 300-byte
        ' file gives start 300, length 0, so "".
        Dim all = If(IO.File.Exists(BFO.Log.FilePath), IO.File.ReadAllBytes(BFO.Log.FilePath), {})
        Return Text.Encoding.UTF8.GetString(all, CInt(Math.Min(mark, all.Length)), CInt(Math.Max(0, all.Length - mark)))
    End Function

    Private Shared Function LogMark() As Long
        ' The mark is a byte length, matching how LogSince slices the file, so it must be taken
        ' before the action whose log lines are wanted.
        Return If(IO.File.Exists(BFO.Log.FilePath), New IO.FileInfo(BFO.Log.FilePath).Length, 0)
    End Function

    ' ---- export / import

    <Fact>
    Public Sub Export_writes_the_grid_and_import_reads_a_file_back()
        Init()
        AddTime("GX1", 1)
        Dim f = Open()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "zt6_export.csv")
        ' The file is deleted first, so a file left by an earlier run cannot satisfy the read.
        IO.File.Delete(path)
        AnswerSaveDialog(path)
        ClickTool(f, "mnuexport")
        ' One t_gxtime row was added, so the export holds a header line and one data line.
        Dim lines = IO.File.ReadAllLines(path)
        Assert.Contains("流程单号", lines(0))
        Assert.Equal(2, lines.Length)
        Assert.Contains("LC001", lines(1))

        ' Written with a UTF-8 byte-order mark; the imported row LC009 is added after the existing
        ' LC001 in the grid.
        IO.File.WriteAllText(path, "流程单号,工序代码" & vbCrLf & "LC009,GX9" & vbCrLf, New Text.UTF8Encoding(True))
        AnswerFileDialog(path)
        ClickTool(f, "mnuimport")
        Assert.Equal({"LC001", "LC009"}, Column(Grid(f, "vsContent"), "FBillNo"))
    End Sub

    ' ---- template print

    <Fact>
    Public Sub Print_preview_and_setup_key_the_ticked_rows()
        Init()
        ' Three starts at 40, 30 and 20 minutes ago; ticking rows 0 and 2 must key a and c and
        ' leave out the middle row.
        Dim a = AddTime("GX1", 1, minutesAgo:=40)
        AddTime("GX1", 1, minutesAgo:=30)
        Dim c = AddTime("GX1", 1, minutesAgo:=20)
        Dim f = Open()
        ' Split printing off, so each ticked row gives exactly one key.
        SetSplit(f, False)
        Tick(Grid(f, "vsContent"), 0, 2)
        ClickTool(f, "mnunote")
        ' Keys are read back for FUserID 16394, ordered by FInt1.
        Dim keys = Table("select FID,FFlag,FInt1,FInt2 from t_rptnotefilter where FUserID=16394 order by FInt1")
        Assert.Equal({a, c}, keys.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("FID"))))
        Assert.All(keys.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(28501, CInt(r("FFlag"))))
        ' The preview window's title carries the number of keyed rows.
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("套打预览") AndAlso x.Text.Contains("2 行"))

        ClickTool(f, "mnunoteset")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("套打设置") AndAlso x.Text.Contains("2 行"))
    End Sub

    Private Shared Sub SetSplit(f As Form, wanted As Boolean)
        ' The item is clicked only when its check state differs, so it ends in the wanted state
        ' whatever it was before.
        If CType(Tool(f, "mnuPrintSplit"), ToolStripMenuItem).Checked <> wanted Then ClickTool(f, "mnuPrintSplit")
    End Sub

    <Fact>
    Public Sub Split_print_keys_one_label_per_good_piece_and_skips_rows_without_completion()
        Init()
        ' Only row a gets a detail (3 good pieces); the second start has FIDWG 0, so it has no
        ' completion.
        Dim mx = AddMx("GX1", 3)
        Dim a = AddTime("GX1", 1, fidwg:=mx, minutesAgo:=40)
        AddTime("GX1", 1, minutesAgo:=30)
        Dim f = Open()
        SetSplit(f, True)
        Try
            Tick(Grid(f, "vsContent"), 0, 1)
            ClickTool(f, "mnunote")
        Finally
            ' Split is switched back off in Finally even when ticking or printing throws.
            SetSplit(f, False)
        End Try
        ' Split expected: three keys, all FID a, with FInt1 1 and FInt2 1 to 3, one per good piece
        ' of the detail.
        Dim keys = Table("select FID,FInt1,FInt2 from t_rptnotefilter where FUserID=16394 order by FInt2")
        Assert.Equal({"1/1", "1/2", "1/3"}, keys.Rows.Cast(Of DataRow).Select(Function(r) r("FInt1") & "/" & r("FInt2")))
        Assert.All(keys.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(a, CInt(r("FID"))))
    End Sub

    ' ---- grid settings

    <Fact>
    Public Sub Grid_settings_width_and_order_come_back_when_reopened()
        Init()
        AddTime("GX1", 1)
        ' Column layout for report key 28501 is kept in the local PrileRia.db; it is saved here
        ' and written back in Finally so other tests see the original layout.
        Dim loc = BFO.DBUtil.GetMDBConn("PrileRia.db")
        Dim saved = loc.ExecuteTable("select FRepPage,FRepFld,FRepCap,FRepWid,FRepHide,FRepIndex,FRepSum from T_TblListTitle where FRepKey='28501'")
        Try
            Dim f = Open()
            Dim g = Grid(f, "vsContent")
            ' The border of 流程单号's title is dragged 60 px to the right, over the next title: wider, and in its place.
            Dim cols = g.Columns.Cast(Of DataGridViewColumn).Where(Function(x) x.Visible).OrderBy(Function(x) x.DisplayIndex).ToList()
            ' Dragging the border 60 px should make the column exactly 60 px wider.
            Dim wide = g.Columns("FBillNo").Width + 60
            ' Row index -1 is the header cell.
            Dim border = g.GetCellDisplayRectangle(g.Columns("FBillNo").Index, -1, False)
            ' Mouse down 1 px inside the right edge of the header, moved and released at Right+59,
            ' i.e. 60 px further.
            CallMethod(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, border.Right - 1, border.Y + border.Height \ 2, 0))
            Dim release = New MouseEventArgs(MouseButtons.Left, 1, border.Right + 59, border.Y + border.Height \ 2, 0)
            CallMethod(g, "OnMouseMove", release)
            CallMethod(g, "OnMouseUp", release)
            Assert.Equal(wide, g.Columns("FBillNo").Width)
            ' Resizing must leave the order of visible columns unchanged.
            Assert.Equal(cols, g.Columns.Cast(Of DataGridViewColumn).Where(Function(x) x.Visible).OrderBy(Function(x) x.DisplayIndex))
            ' The fourth title shown is dragged onto the second.
            Dim from = g.GetCellDisplayRectangle(cols(3).Index, -1, False)
            Dim onto = g.GetCellDisplayRectangle(cols(1).Index, -1, False)
            ' Pressed at the centre of the fourth visible title and released at the centre of the
            ' second, so the order becomes 0, 3, 1, 2.
            CallMethod(g, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, from.X + from.Width \ 2, from.Y + from.Height \ 2, 0))
            CallMethod(g, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, onto.X + onto.Width \ 2, onto.Y + onto.Height \ 2, 0))
            Dim shown = g.Columns.Cast(Of DataGridViewColumn).OrderBy(Function(x) x.DisplayIndex).Select(Function(x) x.Name).ToList()
            Assert.Equal({cols(0).Name, cols(3).Name, cols(1).Name, cols(2).Name}, shown.Take(4))
            ' The settings dialog's grid is edited through its DataTable: caption of FGXName on
            ' page 0 is changed, then OK is clicked.
            AnswerDialog(Sub(dlg)
                             Dim dg = AllControls(dlg).OfType(Of DataGridView).First()
                             Dim t = CType(dg.DataSource, DataTable)
                             t.Select("FRepPage=0 and FRepFld='FGXName'")(0)("FRepCap") = "工序名Z"
                             CType(dlg, BFO.FrmGuiSet).btnOK.PerformClick()
                         End Sub)
            ClickTool(f, "mnugridset")
            ' Width, order and caption must survive closing the form and opening it again.
            f.Close()
            Pump(50)

            Dim f2 = Open()
            Dim g2 = Grid(f2, "vsContent")
            Assert.Equal(wide, g2.Columns("FBillNo").Width)
            Assert.Equal(shown, g2.Columns.Cast(Of DataGridViewColumn).Select(Function(x) x.Name))
            Assert.Equal("工序名Z", g2.Columns("FGXName").HeaderText)
            ' The page-0 caption change is expected on vsContent2 as well.
            Assert.Equal("工序名Z", Grid(f2, "vsContent2").Columns("FGXName").HeaderText)
        Finally
            ' Only rows that existed before are updated, matched on page and field.
            For Each r As DataRow In saved.Rows
                loc.ExecuteNonQuery("update T_TblListTitle set FRepCap=@p0,FRepWid=@p1,FRepHide=@p2,FRepIndex=@p3,FRepSum=@p4 where FRepKey='28501' and FRepPage=@p5 and FRepFld=@p6",
                                    r("FRepCap"), r("FRepWid"), r("FRepHide"), r("FRepIndex"), r("FRepSum"), r("FRepPage"), r("FRepFld"))
            Next
        End Try
    End Sub

    ' ---- maintenance

    <Fact>
    Public Sub Repair_gives_a_completion_without_detail_its_detail()
        Init()
        ' An unplanned start 60 minutes ago and a completion now with FIDWG 0, i.e. without a
        ' detail.
        Dim st = AddTime("GX1", 1, minutesAgo:=60, planned:=False)
        Dim done = AddTime("GX1", 3, minutesAgo:=0)
        Dim f = Open()
        ' Repair shows two boxes; both get OK.
        AnswerBox(DialogResult.OK, Nothing, 2)
        ClickTool(f, "mnurepairMxRow")
        Dim fidwg = CInt(Scalar("select FIDWG from t_gxtime where FID=@p0", done))
        Assert.True(fidwg > 0)
        Assert.Equal("GX1", Scalar("select FItemIDNumber from ICMakeFlowEntryMX where FID=@p0", fidwg))
        ' The start must be linked to the same new detail as the completion.
        Assert.Equal(fidwg, CInt(Scalar("select FIDWG from t_gxtime where FID=@p0", st)))
    End Sub

    <Fact>
    Public Sub Recount_sets_the_hours_of_a_detail_from_its_scans()
        Init()
        ' The detail starts with 5 hours; its start and complete scans lie 90 minutes apart.
        Dim mx = AddMx("GX1", 10, hours:=5)
        AddTime("GX1", 1, fidwg:=mx, minutesAgo:=90)
        AddTime("GX1", 3, fidwg:=mx, minutesAgo:=0)
        Dim f = Open()
        AnswerBox(DialogResult.OK)
        ClickTool(f, "mnuReCalMxHour")
        ' 90 minutes gives 1.5 hours, compared to 2 decimal places.
        Assert.Equal(1.5, Convert.ToDouble(Scalar("select FHourSJ from ICMakeFlowEntryMX where FID=@p0", mx)), 2)
    End Sub

    ' ---- stock-in bill (customer App_DORTATIX)

    ''' <summary>
    ''' Box X001 of LC001 packed on step BZ (包装) with serials SN1..SNn (type 99 lot rows of the card),
    ''' and its completion on step RK (入库) with a detail; returns the completion's FID.
    ''' </summary>
    Private Function AddBox(n As Integer) As Integer
        ' For each serial: a BZ completion in box X001, plus a type-99 lot row of the card's item
        ' with FInterIDRK 0.
        For i = 1 To n
            AddTime("BZ", 3, box:="X001", serial:="SN" & i, minutesAgo:=20)
            env.oConn.ExecuteNonQuery("insert into ICStockBillEntryLotNo(FInterID,FEntryID,FItemID,FTranType,FTxt2,FInterIDRK) values(@p0,1,@p1,99,@p2,0)",
                                      sheet, Scalar("select FItemID from ICMakeFlow where FInterID=@p0", sheet), "SN" & i)
        Next
        ' The RK completion's detail has quantity n, one per serial.
        Return AddTime("RK", 3, fidwg:=AddMx("RK", n), box:="X001", minutesAgo:=10)
    End Function

    ''' <summary>The form of customer App_DORTATIX with the completion row rk active in the complete grid.</summary>
    Private Function OpenOnCompletion(rk As Integer) As Form
        Dim f = Open()
        ReloadAll(f)
        Dim g = Grid(f, "vsContent3")
        ' The row is found by FID text and clicked so it becomes the current row.
        Dim r = Column(g, "FID").IndexOf(CStr(rk))
        ClickCell(g, g.Columns("FBillNo").Index, r)
        Return f
    End Function

    <Fact>
    Public Sub Stock_in_bill_takes_the_box_and_its_serials()
        ' The customer given plus steps BZ and RK after GX1.
        Init("App_DORTATIX", "BZ", "包装", "RK", "入库")
        Dim rk = AddBox(3)
        Dim f = OpenOnCompletion(rk)
        Dim seen As New List(Of String)
        AnswerBox(DialogResult.OK, seen)
        ClickTool(f, "mnuGenBill2")
        ' Exactly one box is expected, the one asking the quantity to stock in.
        Assert.Equal({"将产品入库的数量"}, seen)
        ' The newest type-2 bill is the one just made.
        Dim bill = CInt(Scalar("select max(FInterID) from ICStockBill where FTranType=2"))
        Assert.Equal(3.0, Convert.ToDouble(Scalar("select sum(FAuxQty) from ICStockBillEntry where FInterID=@p0", bill)))
        Dim lots = Table("select FTxt2,FHeNo from ICStockBillEntryLotNo where FTranType=2 and FInterID=@p0 order by FTxt2", bill)
        Assert.Equal({"SN1", "SN2", "SN3"}, lots.Rows.Cast(Of DataRow).Select(Function(x) CStr(x("FTxt2"))))
        Assert.All(lots.Rows.Cast(Of DataRow), Sub(x) Assert.NotEqual("", Convert.ToString(x("FHeNo"))))
        ' The three type-99 lot rows are left as they were.
        Assert.Equal(3L, Convert.ToInt64(Scalar("select count(*) from ICStockBillEntryLotNo where FTranType=99")))
        ' Three BZ rows and one RK row carry box X001, and all four are stamped with the new bill.
        Assert.Equal(4L, Convert.ToInt64(Scalar("select count(*) from t_gxtime where FSeqNoX='X001' and FInterIDRK=@p0", bill)))
    End Sub

    <Fact>
    Public Sub A_card_already_stocked_in_to_its_fed_quantity_gets_no_bill()
        Init("App_DORTATIX", "BZ", "包装", "RK", "入库")
        Dim rk = AddBox(2)
        ' An earlier bill of 10 already covers the card's 10 pieces.
        env.oConn.ExecuteNonQuery("insert into ICStockBill(FBillNo,FTranType,FClosed,FCancellation) values('RK0',2,0,0)")
        Dim old = CInt(Scalar("select LAST_INSERT_ID()"))
        env.oConn.ExecuteNonQuery("insert into ICStockBillEntry(FInterID,FEntryID,FItemID,FAuxQty) values(@p0,1,@p1,10)", old, Scalar("select FItemID from ICMakeFlow where FInterID=@p0", sheet))
        Dim f = OpenOnCompletion(rk)
        Dim mark = LogMark()
        AnswerBox(DialogResult.OK)
        ClickTool(f, "mnuGenBill2")
        Assert.Contains("已经入库 10", LogSince(mark))
        ' Only the earlier bill exists and no scan row is stamped.
        Assert.Equal(1L, Convert.ToInt64(Scalar("select count(*) from ICStockBill")))
        Assert.Equal(0L, Convert.ToInt64(Scalar("select count(*) from t_gxtime where FInterIDRK>0")))
    End Sub

    ' ---- rules

    <Fact>
    Public Sub Export_is_refused_to_a_user_without_the_right_and_import_follows_its_own_right()
        Init()
        AddTime("GX1", 1)
        ' A non-system user op becomes the current user with only the Import right.
        env.oConn.ExecuteNonQuery("insert into t_user(FName,FSystem) values('op',0)")
        env.CurrentUser = BFO.Tbl.T_User.Load(env.oConn, "op")
        env.oConn.ExecuteNonQuery("insert into t_accesscontrol(FUserID,FApp,FFrm,FFunc) values(@p0,'SYERP','28501','Import')", CType(env.CurrentUser, BFO.Tbl.T_User).FUserID)
        Dim f = Open()
        Dim seen As New List(Of String)
        Dim mark = LogMark()
        AnswerBox(DialogResult.OK, seen)
        ClickTool(f, "mnuexport")
        ' Export is refused with a single box titled 权限 and a log line naming the user and
        ' 28501.Export.
        Assert.Equal({"权限"}, seen)
        Assert.Contains("用户 op 没有【28501.Export】的权限", LogSince(mark))

        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "zt6_import.csv")
        IO.File.WriteAllText(path, "流程单号" & vbCrLf & "LC009" & vbCrLf, New Text.UTF8Encoding(True))
        AnswerFileDialog(path)
        ClickTool(f, "mnuimport")
        Assert.Contains("LC009", Column(Grid(f, "vsContent"), "FBillNo"))
    End Sub

    <Fact>
    Public Sub Repair_finds_only_completions_without_detail()
        Init()
        Dim mx = AddMx("GX1", 10)
        ' Start and completion both linked to a detail.
        AddTime("GX1", 1, fidwg:=mx, minutesAgo:=60, planned:=False)
        AddTime("GX1", 3, fidwg:=mx, minutesAgo:=50)
        Dim f = Open()
        Dim mark = LogMark()
        AnswerBox(DialogResult.OK, Nothing, 2)
        ClickTool(f, "mnurepairMxRow")
        Dim log = LogSince(mark)
        ' With every completion linked, repair reports all normal and adds no detail.
        Assert.Contains("完工记录都正常", log)
        Assert.DoesNotContain("不正常", log)
        Assert.Equal(1L, Convert.ToInt64(Scalar("select count(*) from ICMakeFlowEntryMX")))

        ' A completion now with no detail.
        AddTime("GX1", 3, minutesAgo:=0)
        mark = LogMark()
        ' One box, answered Cancel, so nothing is repaired and the detail count stays 1.
        AnswerBox(DialogResult.Cancel)
        ClickTool(f, "mnurepairMxRow")
        Assert.Contains("有 1 条完工记录不正常", LogSince(mark))
        Assert.Equal(1L, Convert.ToInt64(Scalar("select count(*) from ICMakeFlowEntryMX")))
    End Sub

    <Fact>
    Public Sub Stock_in_numbers_the_serials_of_a_box_in_lots_of_200()
        Init("App_DORTATIX", "BZ", "包装", "RK", "入库")
        ' 201 serials in one box.
        Dim rk = AddBox(201)
        Dim f = OpenOnCompletion(rk)
        AnswerBox(DialogResult.OK)
        ClickTool(f, "mnuGenBill2")
        ' Lot rows are grouped by FHeNo in order of first appearance: 200 serials in the first
        ' group, then the one left over.
        Dim lots = Table("select FHeNo,count(*) as n from ICStockBillEntryLotNo where FTranType=2 group by FHeNo order by min(FID)")
        Assert.Equal({200L, 1L}, lots.Rows.Cast(Of DataRow).Select(Function(x) Convert.ToInt64(x("n"))))
    End Sub

End Class
