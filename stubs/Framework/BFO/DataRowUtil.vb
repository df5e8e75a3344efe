' Stand-in for the host framework's DataRow readers: a DBNull reads as 0 or "".
Namespace BFO

    Public Module DataRowUtil
        Public Function IntD(row As DataRow, col As String) As Integer
            Return InputUtil.ToInt(row(col))
        End Function

        Public Function TxtD(row As DataRow, col As String) As String
            Dim v = row(col)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Return CStr(v)
        End Function
    End Module

End Namespace
