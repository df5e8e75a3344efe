' Stand-in for the host framework's user class (stand-in table t_user).
Namespace BFO.Tbl

    Public Class T_User
        Public FUserID As Integer
        Public FName As String = ""
        Public FSystem As Integer

        ''' <summary>The user of that name, or Nothing.</summary>
        Public Shared Function Load(conn As ADODB.Connection, name As String) As T_User
            Dim dt = conn.ExecuteTable("select FUserID,FName,FSystem from t_user where FName=@p0".Replace("@p0", "'" & name.Replace("'", "''") & "'"))
            If dt.Rows.Count = 0 Then Return Nothing
            Return New T_User With {.FUserID = dt.Rows(0)("FUserID"), .FName = dt.Rows(0)("FName"), .FSystem = dt.Rows(0)("FSystem")}
        End Function

        Public Function IsSystemUser(conn As ADODB.Connection) As Boolean
            Return FSystem <> 0
        End Function
    End Class

End Namespace
