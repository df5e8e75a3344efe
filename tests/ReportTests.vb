' The daily report 工序日报表 (entries Rpt28502 / Rpt28002 → frmListRpt28002).
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so closing every open
    ''' form here keeps one test's report windows and dialogs from being found by the next test's
    ''' OpenForm and OpenForms lookups.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    ''' <summary>
    ''' Set by OpenReport; AddDone writes through its connection, so OpenReport must build it before
    ''' any AddDone call.
    ''' </summary>
    Private m_Env As BFO.Env
    ''' <summary>
    ''' Item id of P01, which the template-setup test expects as the FInterID key of the active row.
    ''' </summary>
    Private m_ProductId As Integer

    ''' <summary>A completed step as the report lists it: a t_gxtime completion row and its ICMakeFlowEntryMX row.</summary>
    Private Sub AddDone(billNo As String, emp As String, stepCode As String, good As Double, bad As Double)
        ' The detail row has to be inserted first: on the same connection LAST_INSERT_ID() then
        ' returns its id, which the completion row below stores in FIDWG. In the other order the
        ' completion would be linked to the wrong row. The sheet's FInterID is looked up by bill
        ' number, so the sheet must already exist.
        m_Env.oConn.ExecuteNonQuery("insert into ICMakeFlowEntryMX(FInterID,FEntryID,FQtyLP,FQtyBLP,FHourSJ) values((select FInterID from ICMakeFlow where FBillNo=@p0),1,@p1,@p2,1)", billNo, good, bad)
        ' FAction 3 and FIsLast 1 make a latest completion row, stamped NOW() so that it falls
        ' inside the report's default date range of today.
        m_Env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FAction,FActionTime,FIsLast,FIDWG) values(@p0,@p1,@p2,3,NOW(),1,LAST_INSERT_ID())", billNo, emp, stepCode)
    End Sub

    ''' <summary>Today's completions: E01 50+1 and 30+2, E02 40+0; the report opened from the host.</summary>
    Private Function OpenReport(Optional entry As String = "PrileRia.Rpt28502") As Form
        m_Env = HostEnvironment()
        Clean(m_Env)
        m_ProductId = AddItem(m_Env, "P01", "产品一")
        ' The sheet is created before the completions because AddDone finds its FInterID by bill
        ' number.
        AddSheet(m_Env, "LC001", m_ProductId, 100, AddStep(m_Env, "GX01", "切割"), AddStep(m_Env, "GX02", "焊接"))
        AddEmp(m_Env, "E01", "张三")
        AddEmp(m_Env, "E02", "李四")
        ' Good quantities are 50+40+30=120 and bad ones 1+0+2=3. E01 has 80 good and E02 has 40.
        ' GX01 has 90 good and GX02 has 30. The tests assert these totals.
        AddDone("LC001", "E01", "GX01", 50, 1)
        AddDone("LC001", "E02", "GX01", 40, 0)
        AddDone("LC001", "E01", "GX02", 30, 2)
        ' The entry name decides which report entry is shown; the export test passes
        ' PrileRia.Rpt28002 instead of the default.
        Host.HostEnv.CreateEntry(entry).Show(m_Env)
        ' OpenForm pumps pending events and then takes the last open form, which is the report
        ' that was just shown.
        Return OpenForm(Of Form)()
    End Function

    Private Shared Function Grid(f As Form) As AxFPUSpreadADO.AxfpSpread
        Return Ctl(Of AxFPUSpreadADO.AxfpSpread)(f, "vsContent")
    End Function

    ''' <summary>Column fld of every grid row, as shown.</summary>
    Private Shared Function Column(f As Form, fld As String) As String()
        Dim g = Grid(f)
        ' Grid rows are 1-based and run up to MaxRows, so subtotal and total rows are included
        ' along with the data rows.
        Return Enumerable.Range(1, g.MaxRows).Select(Function(r) g.Txt(fld, r)).ToArray
    End Function

    Private Shared Function Sums(f As Form) As Double()
        ' Val turns each shown text into a number, and a blank cell gives 0.
        Return Column(f, "FQtyLP").Select(Function(s) Val(s)).ToArray
    End Function

    ''' <summary>Answers the header double-click's InputBox with an option.</summary>
    Private Shared Sub HeaderOption(f As Form, fld As String, opt As String)
        Dim g = Grid(f)
        ' The answer is armed before the click because the header double-click blocks inside the
        ' modal InputBox, and only the timer can reach the dialog from there.
        AnswerDialog(Sub(d)
                         AllControls(d).OfType(Of TextBox).First.Text = opt
                         AllControls(d).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                     End Sub)
        ' GetColOrder is 1-based while ClickCell takes 0-based indexes, hence the -1. Row -1 is
        ' the header row.
        ClickCell(g, g.GetColOrder(fld) - 1, -1, True)
    End Sub


    <Fact>
    Public Sub Filter_refresh_and_keyword_list_completed_steps_with_a_totals_row()
        Dim f = OpenReport()
        ' The three data rows leave FQY blank, and only the totals row carries the 合计 label.
        Assert.Equal({"", "", "", "合计"}, Column(f, "FQY"))
        ' Rows come in insert order, 50, 40 and 30, followed by the total 120.
        Assert.Equal({50.0, 40, 30, 120}, Sums(f))

        Dim d1 = Ctl(Of DateTimePicker)(f, "dtpFDate1"), d2 = Ctl(Of DateTimePicker)(f, "dtpFDate2")
        d1.Value = Date.Today.AddDays(-1)
        d2.Value = Date.Today.AddDays(-1)
        ' With both dates set to yesterday, none of today's completions fall in the range, so only
        ' the totals row is left.
        Ctl(Of Button)(f, "btnOK").PerformClick()
        Assert.Equal({"合计"}, Column(f, "FQY"))

        ' The employee item's button opens the host selector; E01 is its first row.
        d1.Value = Date.Today
        d2.Value = Date.Today
        Dim empBox = Ctl(Of TextBox)(f, "txtt1.FEmpCode")
        ' The selector's OK is answered before the button click opens it; its first row is picked.
        AnswerDialog(Sub(d) Ctl(Of Button)(d, "btnOK").PerformClick())
        AllControls(empBox.Parent).OfType(Of Button).First(Function(b) b.Text = "…").PerformClick()
        Assert.Equal("E01", empBox.Text)
        ' Refresh applies the employee filter, so only E01's rows 50 and 30 remain, with a total
        ' of 80.
        ClickTool(f, "mnurefresh")
        Assert.Equal({50.0, 30, 80}, Sums(f))

        ' The employee filter is cleared so that the keyword alone decides which rows are shown.
        empBox.Text = ""
        ' The keyword is E02's name, and the row is still matched and shows E02 in FEmpCode. The
        ' totals row leaves FEmpCode blank.
        Scan(Ctl(Of TextBox)(f, "txtss"), "李四")
        Assert.Equal({"E02", ""}, Column(f, "FEmpCode"))
        Assert.Equal({40.0, 40}, Sums(f))
    End Sub

    <Fact>
    Public Sub Grouping_column_gives_subtotals_per_key_and_a_total_or_only_the_sums()
        Dim f = OpenReport()
        Dim cmb = Ctl(Of ComboBox)(f, "cmbsumcol")
        ' The combo's items are BFO.Item(Of String), and the item is picked by its Value.
        cmb.SelectedItem = cmb.Items.Cast(Of BFO.Item(Of String)).First(Function(i) i.Value = "FEmpCode")
        ClickTool(f, "mnurefresh")
        ' Rows are grouped by employee. E01's 50 and 30 are followed by the subtotal 80, E02's 40
        ' by the subtotal 40, and then comes the total 120.
        Assert.Equal({"E01", "E01", "E01 小计", "E02", "E02 小计", "合计"}, Column(f, "FEmpCode"))
        Assert.Equal({50.0, 30, 80, 40, 40, 120}, Sums(f))

        ' With only-sum checked the data rows are dropped. Bad quantities are 1+2=3 for E01 and 0
        ' for E02, with a total of 3.
        Ctl(Of CheckBox)(f, "chkonlysum").Checked = True
        ClickTool(f, "mnurefresh")
        Assert.Equal({"E01 小计", "E02 小计", "合计"}, Column(f, "FEmpCode"))
        Assert.Equal({"3", "0", "3"}, Column(f, "FQtyBLP"))
    End Sub

    <Fact>
    Public Sub Subtotal_ratio_of_second_sum_over_first_is_normal_only_inside_0_98_to_1_05()
        ' The report is opened only for its environment; the form itself is not used below.
        OpenReport()
        Dim rows As New BFO.Vector
        ' Each key has a single row. The ratios of the second sum over the first are A
        ' 98/100=0.98, B 0.99, C 1.05, and D 5 over 0.
        For Each g In {({"A", "100", "98"}), ({"B", "100", "99"}), ({"C", "100", "105"}), ({"D", "0", "5"})}
            Dim d As New BFO.Dictionary
            d("FEmpCode") = g(0) : d("FQtyLP") = g(1) : d("FQtyBLP") = g(2)
            rows.Add(d)
        Next
        ' The module is reached by its name through the assembly of PrileRia.Rpt28502, and the
        ' method is invoked with no target as a shared method.
        Dim pack = GetType(PrileRia.Rpt28502).Assembly.GetType("PrileRia.MdlBase").GetMethod("PackageRecordsetByVect")
        Dim result = CType(pack.Invoke(Nothing, {rows, "FEmpCode", 1, New List(Of String) From {"FQtyLP", "FQtyBLP"}, "", 28502, ""}), BFO.Vector)
        Dim out = result.List.Cast(Of BFO.Dictionary).ToList
        Assert.Equal({"A 小计", "B 小计", "C 小计", "D 小计", "合计"}, out.Select(Function(d) d.Txt("FEmpCode")))
        ' Both bounds count as 异常: A at exactly 0.98 and C at exactly 1.05. Only B at 0.99 is 正常.
        ' D, whose first sum is 0, is 异常, and the totals row has no note.
        Assert.Equal({"异常", "正常", "异常", "异常", ""}, out.Select(Function(d) d.Txt("fnote")))
        ' With a first sum of 0 the percentage comes out as 0% instead of a division result.
        Assert.Equal("0%", out(3).Txt("fbfb"))
        ' The totals are 100+100+100+0=300 and 98+99+105+5=307.
        Assert.Equal({300.0, 307}, {out(4).Dbl("FQtyLP"), out(4).Dbl("FQtyBLP")})
    End Sub

    <Fact>
    Public Sub Header_double_click_sorts_and_subtotals_by_that_column()
        Dim f = OpenReport()
        ' Option 0 sorts by the clicked column in ascending order, giving 30, 40, 50 and then the
        ' total 120, with no subtotals.
        HeaderOption(f, "FQtyLP", "0")
        Assert.Equal({30.0, 40, 50, 120}, Sums(f))

        ' The rows keep the order left by option 0, so the two E01 rows are not adjacent. Each run
        ' of E01 therefore gets its own subtotal: 30, then E02 with 40, then E01 with 50.
        HeaderOption(f, "FEmpCode", "1")
        Assert.Equal({"E01", "E01 小计", "E02", "E02 小计", "E01", "E01 小计", "合计"}, Column(f, "FEmpCode"))
        Assert.Equal({30.0, 30, 40, 40, 50, 50, 120}, Sums(f))

        ' Option 2 keeps only subtotals. GX02 comes first with its single row of 30, and GX01
        ' follows with 40+50=90.
        HeaderOption(f, "FGXCode", "2")
        Assert.Equal({"GX02 小计", "GX01 小计", "合计"}, Column(f, "FGXCode"))
        Assert.Equal({30.0, 90, 120}, Sums(f))
    End Sub

    <Fact>
    Public Sub Header_options_3_and_4_keep_every_repeated_row_or_the_first_of_each_value()
        Dim f = OpenReport()
        ' Option 3 keeps only the rows whose value repeats. E01's rows 50 and 30 remain, E02's
        ' single row is dropped, and no totals row is shown.
        HeaderOption(f, "FEmpCode", "3")
        Assert.Equal({50.0, 30}, Sums(f))

        ' Refresh reloads all three rows, because option 3 left only two.
        ClickTool(f, "mnurefresh")
        ' Option 4 keeps the first row of each value, E01 with 50 and E02 with 40. The totals row
        ' still shows 120, the sum over all three rows and not the 90 that is shown.
        HeaderOption(f, "FEmpCode", "4")
        Assert.Equal({"E01", "E02", ""}, Column(f, "FEmpCode"))
        Assert.Equal({50.0, 40, 120}, Sums(f))
    End Sub

    <Fact>
    Public Sub Export_grid_settings_template_print_F2_and_F6()
        Dim f = OpenReport("PrileRia.Rpt28002")
        Dim g = Grid(f)
        Dim csv = IO.Path.Combine(IO.Path.GetTempPath, "rp10-report.csv")
        ' Any file left by an earlier run is removed, so the assertion reads this export's output.
        ' File.Delete does not throw when the path is missing.
        IO.File.Delete(csv)
        AnswerDialog(Sub(d)
                         ' The save dialog's editable combo takes the path, and its button text
                         ' depends on the UI language.
                         AllControls(d).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = csv
                         AllControls(d).OfType(Of Button)().First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("保存")).PerformClick()
                     End Sub)
        ClickTool(f, "mnuexport")
        Assert.Contains("李四", IO.File.ReadAllText(csv))

        Dim seen As String = Nothing
        AnswerDialog(Sub(d)
                         seen = d.Text
                         d.Close()
                     End Sub)
        ' The answer records the dialog's title and closes it. The title carries 28502 even though
        ' the entry opened was Rpt28002.
        ClickTool(f, "mnugridset")
        Assert.Equal("表格设置 - 28502", seen)

        ' Rpt28002 maps the template's class to the old code; the active row's FItemID is the key.
        g.SetActiveCell(1, 2)
        ClickTool(f, "mnunote")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text = "套打预览 - 套打 28002/28002: 1 行")
        ' The toolbar's 预览 previews the same way.
        Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text.StartsWith("套打预览")).Close()
        ' The first preview window was closed just before, so the window found here must be the
        ' one the toolbar opened.
        ClickTool(f, "mnupreview")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text = "套打预览 - 套打 28002/28002: 1 行")
        ClickTool(f, "mnunoteset")
        Dim setup = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Text = "套打设置 28002/28002: 1 行")
        ' The setup grid's first row holds the key as text, so the product id is converted with
        ' CStr for the comparison.
        Assert.Equal(CStr(m_ProductId), AllControls(setup).OfType(Of DataGridView).First.Rows(0).Cells("FInterID").Value)

        ' After F2, the answer reads the text of the dialog's first TextBox, which holds the
        ' report's SQL, and then closes it.
        AnswerDialog(Sub(d)
                         seen = AllControls(d).OfType(Of TextBox).First.Text
                         d.Close()
                     End Sub)
        PressKey(f, Keys.F2)
        Assert.Contains("from t_gxtime t1", seen)
        Assert.Contains("t1.FActionTime >=", seen)

        ' The active cell is put on the bill-number column of the first row before F6 is pressed
        ' on the grid.
        g.SetActiveCell(g.GetColOrder("FBillNo"), 1)
        PressKey(g, Keys.F6)
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(x) x.Text.StartsWith("工序流程单 "))
    End Sub

End Class
