' Stand-in for the host ERP program: what it does for a plug-in and no more. It opens the
' databases, builds BFO.Env (connection, current user, system parameters, selector, the customer
' extension chosen by a setting), runs the plug-ins' start-up calls and calls an entry class.
' Settings (environment): ERP_DB connection string, ERP_ACCT account name, ERP_USER user name,
' ERP_CUSTOMER customer hook.
Imports System.Reflection

Public Module HostEnv

    Public Const DefaultConnection As String =
        "Server=127.0.0.1;Port=3307;User ID=erp;Password=erp;Database=erp;CharSet=utf8mb4;AllowUserVariables=true;ConvertZeroDateTime=true"

    Private Function Setting(name As String, def As String) As String
        Dim v = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(v), def, v)
    End Function

    ''' <summary>Builds the environment as the host does after its login.</summary>
    Public Function Create(Optional userName As String = Nothing, Optional customer As String = Nothing) As BFO.Env
        Dim conn As New ADODB.Connection(Setting("ERP_DB", DefaultConnection))
        Dim env As New BFO.Env With {.oConn = conn, .oSel = New BFO.Common.ReportSelect()}
        BFO.Env.Current = env
        conn.Properties.AcctName = Setting("ERP_ACCT", "erp")
        env.CurrentUser = BFO.Tbl.T_User.Load(conn, If(userName, Setting("ERP_USER", "administrator")))
        For Each r As DataRow In conn.ExecuteTable("select FKey,FValue from t_sysicprop").Rows
            env.oDictSysICProp(r("FKey")) = If(IsDBNull(r("FValue")), "", r("FValue"))
        Next
        customer = If(customer, Setting("ERP_CUSTOMER", ""))
        If customer <> "" Then env.oTOPExFunc = BFO.Common.TOPExFunc.Create(customer)
        Return env
    End Function

    Private Function PluginAssembly(name As String) As Assembly
        Dim path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".dll")
        If Not IO.File.Exists(path) Then Return Nothing
        Return Assembly.LoadFrom(path)
    End Function

    ''' <summary>The entry class of a plug-in by its full name, e.g. PeldeLix.AppPlugin.</summary>
    Public Function CreateEntry(className As String) As BFO.Common.IBridgeShow
        Dim asm = PluginAssembly(className.Split("."c)(0))
        Dim t = If(asm Is Nothing, Nothing, asm.GetType(className, False, True))
        If t Is Nothing Then Throw New ArgumentException("没有这个入口类：" & className)
        Return DirectCast(Activator.CreateInstance(t), BFO.Common.IBridgeShow)
    End Function

    ''' <summary>The start-up calls the host makes after login, before its main window.</summary>
    Public Sub StartUp(env As BFO.Env)
        Dim asm = PluginAssembly("PeldeLix")
        If asm IsNot Nothing Then
            Dim plugin As Object = Activator.CreateInstance(asm.GetType("PeldeLix.AppPlugin"))
            plugin.ClientStartUp(env)
        End If
    End Sub

End Module
