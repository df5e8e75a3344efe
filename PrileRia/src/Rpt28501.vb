' Launches the class-28501 bill entry form, picking the form variant from the runtime type name of
' the host's extension-function object.
Imports BFO.Common
Imports JYPublicBase
Imports JYPublicBase.Wms
Imports JYExcExpImp

Public Class Rpt28501
	Implements BFO.Common.IBridgeShow

	Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
		g_SysGuiType = 1
        ' The clone is given the local database connection. The host's extension and connection
        ' function objects are then copied onto the shared MyEnv before any form is built.
        MyEnv = env.Clone(Nothing, GetDbConnLoc(), False)
        g_AcctName = env.oConn.Properties.AcctName
        MyEnv.oTOPExFunc = env.oTOPExFunc
        MyEnv.oConnFunc = env.oConnFunc

        If Not env.oTOPExFunc Is Nothing Then
			' Only the type name "App_HB" selects the HB form. Any other name, or no extension
			' object at all, gets the ZT form.
			Select Case env.oTOPExFunc.GetType().Name
				Case "App_HB"
                    Dim fTabForm As New frmBillJXCEntryDTHB
                    fTabForm.m_FClassTypeID = 28501
                    fTabForm.InitData()
                    fTabForm.Show()
                Case Else
                    Dim fTabForm As New frmBillJXCEntryDTZT
                    fTabForm.m_FClassTypeID = 28501
                    fTabForm.InitData()
                    fTabForm.Show()
            End Select
        Else
            Dim fTabForm As New frmBillJXCEntryDTZT
            fTabForm.m_FClassTypeID = 28501
            fTabForm.InitData()
            fTabForm.Show()
        End If

	End Sub

End Class

Public Class Rpt28001
	Implements BFO.Common.IBridgeShow

	Public Sub Show(ByVal env As BFO.Env) Implements BFO.Common.IBridgeShow.Show
		' Turns on old-id mapping in MdlMain, then runs the 28501 launcher.
		RightIsCompat = True
		Dim newShow As New Rpt28501
		newShow.Show(env)
	End Sub

End Class
