' PrileRia's entry classes, called as the host calls them: each opens its window with its list loaded.
Public Class EntryTests
    Implements IDisposable

    ''' <summary>
    ''' Runs CloseAll after each case; xUnit makes a new instance for every case and disposes it
    ''' afterwards.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Theory>
    <InlineData("PrileRia.Rpt28501", Nothing, "frmBillJXCEntryDTZT", "工序扫码过程表（计时）")>
    <InlineData("PrileRia.Rpt28001", Nothing, "frmBillJXCEntryDTZT", "工序扫码过程表（计时）")>
    <InlineData("PrileRia.Rpt28502", Nothing, "frmListRpt28002", "工序日报表")>
    <InlineData("PrileRia.Rpt28002", Nothing, "frmListRpt28002", "工序日报表")>
    <InlineData("PrileRia.Rpt28503", Nothing, "frmBillJXCEntryDTJJ", "工序扫码过程表（计件）")>
    <InlineData("PrileRia.RptExtend", Nothing, "FrmAutoPause", "")>
    <InlineData("PrileRia.Rpt28501", "App_HB", "frmBillJXCEntryDTHB", "工序扫码过程表（计时）")>
    Public Sub Entry_class_opens_its_window(entry As String, customer As String, formName As String, title As String)
        Dim env = HostEnvironment(customer)
        Host.HostEnv.CreateEntry(entry).Show(env)
        Pump(200)
        ' Last takes the newest window of that type, so one left over from an earlier case is
        ' passed over; no match makes Last throw.
        Dim f = Application.OpenForms.Cast(Of Form).Last(Function(x) x.GetType.Name = formName)
        Assert.True(f.Visible)
        ' The expected title is a prefix of the caption, so the empty title given for FrmAutoPause
        ' accepts any caption.
        Assert.StartsWith(title, f.Text)
    End Sub

End Class
