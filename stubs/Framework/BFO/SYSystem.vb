' Stand-in for the host framework's system strings, read from the stand-in table t_sysstring.
Namespace BFO.Mdl

    Public Class SYSystem
        Public Function GetSysString(key As String) As String
            Dim v = Env.Current.oConn.ExecuteScalar("select FValue from t_sysstring where FKey=@p0", key)
            Return If(v Is Nothing, "", CStr(v))
        End Function
    End Class

End Namespace
