' Stand-in for the host framework's rights check (BFO.Tbl.T_AccessControl) over the stand-in table
' t_accesscontrol: a system user holds every right, any other user the rights listed for him there.
Namespace BFO.Tbl

    Public Class T_AccessControl

        ''' <summary>
        ''' Whether the environment's user holds right FFunc of form FFrm in application FApp. A refusal
        ''' is shown (naming FName, or the form and right) when showNote is set, and always logged.
        ''' </summary>
        Public Shared Function CheckAccessRight(env As Env, FApp As String, FFrm As String, FFunc As String, FName As String,
                                                Optional showNote As Boolean = True, Optional owner As Object = Nothing,
                                                Optional flag As Boolean = False) As Boolean
            Dim user = TryCast(env.CurrentUser, T_User)
            If user Is Nothing Then Return Deny(Nothing, FApp, FFrm, FFunc, FName, showNote)
            If user.IsSystemUser(env.oConn) Then Return True
            Dim n = env.oConn.ExecuteScalar("select count(*) from t_accesscontrol where FUserID=@p0 and FApp=@p1 and FFrm=@p2 and FFunc=@p3",
                                            user.FUserID, If(FApp, ""), If(FFrm, ""), If(FFunc, ""))
            If InputUtil.ToInt(n) > 0 Then Return True
            Return Deny(user, FApp, FFrm, FFunc, FName, showNote)
        End Function

        Private Shared Function Deny(user As T_User, FApp As String, FFrm As String, FFunc As String, FName As String, showNote As Boolean) As Boolean
            Dim what = If(String.IsNullOrEmpty(FName), FFrm & "." & FFunc, FName)
            Dim text = String.Format("用户 {0} 没有【{1}】的权限。", If(user Is Nothing, "", user.FName), what)
            Log.Write("rights", text & " (" & FApp & "/" & FFrm & "/" & FFunc & ")")
            If showNote Then System.Windows.Forms.MessageBox.Show(text, "权限", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Function
    End Class

End Namespace
