' Stand-in for the host ERP program's start: Host.exe <entry class> [--customer App_X] [--user name].
' ERP_RELAY (environment) names a serial port for the relay board stand-in, started first.
Imports System.Globalization

Module Program

    <STAThread>
    Sub Main(args As String())
        Dim zh = CultureInfo.GetCultureInfo("zh-CN")
        Threading.Thread.CurrentThread.CurrentCulture = zh
        Threading.Thread.CurrentThread.CurrentUICulture = zh
        Application.EnableVisualStyles()
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: Host.exe <entry class> [--customer App_X] [--user name]")
            Environment.Exit(2)
        End If
        Dim customer As String = Nothing, user As String = Nothing
        For i = 1 To args.Length - 2
            If args(i) = "--customer" Then customer = args(i + 1)
            If args(i) = "--user" Then user = args(i + 1)
        Next
        Dim relayPort = Environment.GetEnvironmentVariable("ERP_RELAY")
        Dim relay = If(String.IsNullOrEmpty(relayPort), Nothing, New RelayBoard(relayPort))
        Dim env = HostEnv.Create(user, customer)
        HostEnv.StartUp(env)
        HostEnv.CreateEntry(args(0)).Show(env)

        ' Runs until the plug-in's windows are closed.
        Dim ctx As New ApplicationContext
        Dim poll As New Timer With {.Interval = 300}
        AddHandler poll.Tick, Sub()
                                  If Application.OpenForms.Count = 0 Then ctx.ExitThread()
                              End Sub
        poll.Start()
        Application.Run(ctx)
        relay?.Dispose()
    End Sub

End Module
