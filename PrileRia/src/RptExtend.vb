' Opens the auto-pause form after cloning the environment, and leaves g_SysGuiType as it is.
Imports BFO.Common

Public Class RptExtend
	Implements BFO.Common.IBridgeShow
	Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
        MyEnv = env.Clone(Nothing, GetDbConnLoc(), False)
        Dim fTabForm As New FrmAutoPause
        fTabForm.Show()
    End Sub

End Class
