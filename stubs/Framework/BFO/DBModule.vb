' Stand-in for the host framework's DBModule: typed reads of a DataRow's column by position, a
' DBNull giving 0 or "". (A class with shared members, so they do not mix with BFO.DataRowUtil's.)
Namespace BFO

    Public NotInheritable Class DBModule
        Private Sub New()
        End Sub

        Public Shared Function IntD(row As DataRow, index As Integer, Optional def As Integer = 0) As Integer
            Dim v = row(index)
            Return If(TypeOf v Is DBNull, def, InputUtil.ToInt(v))
        End Function

        Public Shared Function TxtD(row As DataRow, index As Integer, Optional def As String = "") As String
            Dim v = row(index)
            Return If(TypeOf v Is DBNull, def, Convert.ToString(v))
        End Function

        Public Shared Function DecD(row As DataRow, index As Integer, Optional def As Decimal = 0) As Decimal
            Dim v = row(index)
            If TypeOf v Is DBNull Then Return def
            Try
                Return Convert.ToDecimal(v, Globalization.CultureInfo.InvariantCulture)
            Catch ex As FormatException
                Return def
            End Try
        End Function
    End Class

End Namespace
