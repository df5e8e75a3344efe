' Opens the bill entry form for class 28503 after setting the GUI-type flag, the shared
' environment clone and the account name.
Imports BFO.Common

Public Class Rpt28503
    Implements BFO.Common.IBridgeShow

    Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
        g_SysGuiType = 1
        MyEnv = env.Clone(Nothing, GetDbConnLoc(), False)
        g_AcctName = env.oConn.Properties.AcctName

        Dim fTabForm As New frmBillJXCEntryDTJJ
        fTabForm.m_FClassTypeID = 28503
        fTabForm.InitData()
        fTabForm.Show()

    End Sub

End Class
