' Opens the list report form for class 28502. Rpt28002 does the same after turning on old-id
' mapping.
Imports BFO.Common

Public Class Rpt28502
	Implements BFO.Common.IBridgeShow

	Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
		g_SysGuiType = 1
        ' Unlike the bill launchers, this one leaves g_AcctName unchanged.
        MyEnv = env.Clone(Nothing, GetDbConnLoc(), False)

        Dim fTabForm As New frmListRpt28002
        fTabForm.m_FClassTypeID = 28502

        fTabForm.InitData(Nothing)

        fTabForm.Show()

	End Sub

End Class

Public Class Rpt28002
	Implements BFO.Common.IBridgeShow

	Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
		RightIsCompat = True
		Dim newShow As New Rpt28502
		newShow.Show(env)
	End Sub

End Class
