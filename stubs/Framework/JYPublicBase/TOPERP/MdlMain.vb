' Stand-in for the host's shared library JYPublicBase.TOPERP, module MdlMain: the rights check
' (through the framework's T_AccessControl) and the system log, which goes to the host log here.
Namespace JYPublicBase.TOPERP

    Public Module MdlMain

        ''' <summary>Whether the current user holds right FFunc of form FFrm in application FApp.</summary>
        Public Function CheckAccessRight(oConn As ADODB.Connection, FApp As String, FFrm As String, FFunc As String, FName As String,
                                         Optional IsShowNote As Boolean = True) As Boolean
            Dim env = BFO.Env.Current.Clone(oConn, Nothing, True)
            Return BFO.Tbl.T_AccessControl.CheckAccessRight(env, FApp, FFrm, FFunc, FName, IsShowNote, Nothing, False)
        End Function

        ''' <summary>One line of the system log: log type, right, bill id and the text.</summary>
        Public Sub WriteSYLog(env As BFO.Env, FLogType As Integer, FRightID As Integer, FInterID As Integer, FText As String)
            Dim user = TryCast(env.CurrentUser, BFO.Tbl.T_User)
            BFO.Log.Write("sylog", String.Format("{0} {1} {2} user={3}: {4}", FLogType, FRightID, FInterID, If(user Is Nothing, "", user.FName), FText))
        End Sub

    End Module

End Namespace
