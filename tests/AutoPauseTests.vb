' The auto-pause form 正班下班自动暂停未完成工序 (entry RptExtend → FrmAutoPause),
' and the shift rules of modWorkTime it rests on (driven by the functions' own date parameters).
Imports PrileRia

Public Class AutoPauseTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    Private m_Env As BFO.Env

    ''' <summary>The form opened from the host with the shift settings given (the module's environment is set by it).</summary>
    Private Function OpenAutoPause(starts As String, ends As String, pauses As String) As Form
        m_Env = HostEnvironment()
        Clean(m_Env)
        m_Env.oDictSysICProp("FCJYGDoGXStart") = starts
        m_Env.oDictSysICProp("FCJYGDoGXEnd") = ends
        m_Env.oDictSysICProp("FCJYGGXEndAutoPause") = pauses
        Host.HostEnv.CreateEntry("PrileRia.RptExtend").Show(m_Env)
        Return OpenForm(Of Form)()
    End Function

    Private Sub AddRow(billNo As String, emp As String, stepCode As String, action As Integer, isLast As Integer)
        m_Env.oConn.ExecuteNonQuery("insert into t_gxtime(FBillNo,FEmpCode,FGXCode,FAction,FActionTime,FIsLast,FIDWG,FQtyJH) values(@p0,@p1,@p2,@p3,NOW() - INTERVAL 1 HOUR,@p4,0,10)",
                                    billNo, emp, stepCode, action, isLast)
    End Sub

    ''' <summary>GetWorkTimeStatus at now; the outputs as "status mode endSpan HH:mm(officeEnd) autoPause".</summary>
    Private Shared Function Status(mode As ETimeMode, now As Date) As String
        Dim span As TimeSpan, officeEnd As Date, autoPause As Boolean
        Dim st = modWorkTime.GetWorkTimeStatus(mode, now, span, officeEnd, autoPause)
        Return String.Join(" ", st, If(mode = ETimeMode.Day, "Day", If(mode = ETimeMode.Night, "Night", "?")), BFO.DateUtil.ToTimeStr(span), officeEnd.ToString("HH:mm"), autoPause)
    End Function

    Private Const DayNightStart As String = "8:00,13:00,18:00|20:00,0:00,5:00"
    Private Const DayNightEnd As String = "12:00,17:00,20:00|23:30,4:00,7:30"

    <Fact>
    Public Sub At_closing_time_every_running_step_is_paused()
        Dim n = Date.Now
        Dim f = OpenAutoPause(n.AddMinutes(-30).ToString("H:mm"), n.AddMinutes(30).ToString("H:mm"), "1")
        AddSheet(m_Env, "LC001", AddItem(m_Env, "P01", "产品一"), 100, AddStep(m_Env, "GX01", "切割"), AddStep(m_Env, "GX02", "焊接"))
        AddEmp(m_Env, "E01", "张三", "GX01,GX02")
        AddEmp(m_Env, "E02", "李四", "GX01,GX02")
        AddRow("LC001", "E01", "GX01", 1, 1)
        AddRow("LC001", "E02", "GX01", 1, 1)
        AddRow("LC001", "E02", "GX02", 1, 0)
        AddRow("LC001", "E02", "GX02", 2, 1)
        AddRow("LC001", "E01", "GX02", 3, 1)
        Pump(1500)
        Assert.Equal("上班时间", Ctl(Of GroupBox)(f, "GroupBox_mode").Text)
        Assert.Equal(n.AddMinutes(30).ToString("HH:mm"), Ctl(Of Label)(f, "lbl_nextTime").Text)
        Assert.Matches("^00:(2[89]|30):\d\d$", Ctl(Of Label)(f, "lbl_endSpan").Text)

        ' The shift's end passes: the next tick is closing time and pauses the running steps.
        m_Env.oDictSysICProp("FCJYGDoGXEnd") = n.AddMinutes(-1).ToString("H:mm")
        Pump(1500)
        Assert.Equal("下班时间", Ctl(Of GroupBox)(f, "GroupBox_mode").Text)
        Assert.Equal("00:00:00", Ctl(Of Label)(f, "lbl_endSpan").Text)
        Dim paused = m_Env.oConn.ExecuteTable("select FEmpCode,FGXCode from t_gxtime where FAction=2 and FIsLast=1 and FPauseYY='下班自动暂停' order by FEmpCode").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & r(1))
        ' Sunday counts as the end of the work week: nothing is paused then.
        Assert.Equal(If(Date.Today.DayOfWeek = DayOfWeek.Sunday, {}, {"E01/GX01", "E02/GX01"}), paused)
        Assert.Equal(If(Date.Today.DayOfWeek = DayOfWeek.Sunday, 5, 7), CInt(m_Env.oConn.ExecuteScalar("select count(*) from t_gxtime")))
        ' The count the form shows each minute: the running steps only.
        Assert.Equal(If(Date.Today.DayOfWeek = DayOfWeek.Sunday, 2, 0), CallMethod(f, "RefreshCount", Date.Now))
    End Sub

    <Fact>
    Public Sub Day_shift_status_at_the_edges_of_each_segment()
        OpenAutoPause(DayNightStart, DayNightEnd, "0|1|0")
        Dim t = Date.Today
        Assert.Equal("ClosingTime Day 00:00:00 00:00 False", Status(ETimeMode.Day, t.AddHours(7).AddMinutes(44)))
        ' A segment opens 15 minutes early; without auto pause after the first, office time runs to the second's end.
        Assert.Equal("OfficeTime Day 04:15:00 17:00 False", Status(ETimeMode.Day, t.AddHours(7).AddMinutes(45)))
        Assert.Equal("OfficeTime Day 00:00:00 17:00 False", Status(ETimeMode.Day, t.AddHours(12)))
        Assert.Equal("ClosingTime Day 00:00:00 00:00 False", Status(ETimeMode.Day, t.AddHours(12).AddMinutes(1)))
        Assert.Equal("OfficeTime Day 04:15:00 17:00 False", Status(ETimeMode.Day, t.AddHours(12).AddMinutes(45)))
        Assert.Equal("ClosingTime Day 00:00:00 00:00 True", Status(ETimeMode.Day, t.AddHours(17).AddMinutes(1)))
        Assert.Equal("OverTime Day 02:15:00 20:00 False", Status(ETimeMode.Day, t.AddHours(17).AddMinutes(45)))
        Assert.Equal("ClosingTime Day 00:00:00 00:00 False", Status(ETimeMode.Day, t.AddHours(20).AddMinutes(1)))
        ' An unknown mode is found from the time: past the day start and before the night start it is the day shift.
        Assert.Equal("OfficeTime Day 02:00:00 17:00 False", Status(ETimeMode.Unknown, t.AddHours(10)))
        Assert.Equal("白班正班", modWorkTime.GetWorkTimeStatusStr(ETimeMode.Day, ETimeStatus.OfficeTime))
        Assert.Equal("白班加班", modWorkTime.GetWorkTimeStatusStr(ETimeMode.Day, ETimeStatus.OverTime))
        Assert.Equal("下班时间", modWorkTime.GetWorkTimeStatusStr(ETimeMode.Day, ETimeStatus.ClosingTime))
    End Sub

    <Fact>
    Public Sub Night_shift_runs_across_midnight()
        OpenAutoPause(DayNightStart, DayNightEnd, "1|1|1")
        Dim t = Date.Today
        Assert.Equal("OfficeTime Night 00:30:00 23:30 False", Status(ETimeMode.Night, t.AddHours(23)))
        Assert.Equal("OfficeTime Night 03:00:00 04:00 False", Status(ETimeMode.Night, t.AddDays(1).AddHours(1)))
        ' Early morning of today belongs to the shift that began last evening.
        Assert.Equal("OfficeTime Night 03:00:00 04:00 False", Status(ETimeMode.Night, t.AddHours(1)))
        Assert.Equal("ClosingTime Night 00:00:00 00:00 True", Status(ETimeMode.Night, t.AddDays(1).AddHours(4).AddMinutes(30)))
        Assert.Equal("OverTime Night 02:30:00 07:30 False", Status(ETimeMode.Night, t.AddDays(1).AddHours(5)))
        Assert.Equal("OfficeTime Night 02:30:00 23:30 False", Status(ETimeMode.Unknown, t.AddHours(21)))
        Assert.Equal("夜班正班", modWorkTime.GetWorkTimeStatusStr(ETimeMode.Night, ETimeStatus.OfficeTime))
        Assert.Equal("夜班加班", modWorkTime.GetWorkTimeStatusStr(ETimeMode.Night, ETimeStatus.OverTime))
    End Sub

    <Fact>
    Public Sub Overnight_shift_is_found_at_month_end()
        OpenAutoPause(DayNightStart, DayNightEnd, "1|1|1")
        Dim monthStart = Date.Today.AddDays(1 - Date.Today.Day)
        Assert.Equal("OfficeTime Night 03:00:00 04:00 False", Status(ETimeMode.Night, monthStart.AddHours(1)))
        Assert.Equal("OfficeTime Night 03:00:00 04:00 False", Status(ETimeMode.Night, monthStart.AddDays(-1).AddHours(1)))
    End Sub

    <Fact>
    Public Sub Auto_pause_needs_a_positive_setting_and_never_runs_on_Sunday()
        OpenAutoPause(DayNightStart, DayNightEnd, "0| 0")
        Assert.False(CallMethod(New modWorkTime, "HasCloseTimeAutoPause"))
        Assert.Equal("ClosingTime Day 00:00:00 00:00 False", Status(ETimeMode.Day, Date.Today.AddHours(17).AddMinutes(1)))
        m_Env.oDictSysICProp("FCJYGGXEndAutoPause") = "0| 1"
        Assert.True(CallMethod(New modWorkTime, "HasCloseTimeAutoPause"))
        ' An index past the entries falls back to the first one.
        Assert.Equal("ClosingTime Day 00:00:00 00:00 False", Status(ETimeMode.Day, Date.Today.AddHours(20).AddMinutes(1)))
        Dim sunday = Date.Today.AddDays(7 - Date.Today.DayOfWeek)
        Assert.True(modWorkTime.IsWorkEnd_IgnoreAutoPause(sunday.AddHours(17)))
        Assert.False(modWorkTime.IsWorkEnd_IgnoreAutoPause(sunday.AddDays(1).AddHours(17)))
    End Sub

End Class
