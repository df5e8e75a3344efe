' Stand-in for the host framework's DBUtil: reads and helpers over the ADODB stand-in connection.
Namespace BFO

    Partial Public Class DBUtil

        Public Shared Function GetDataTable(conn As ADODB.Connection, sql As String) As DataTable
            Return conn.ExecuteTable(sql)
        End Function

        ''' <summary>First cell of the first row, or Nothing when there is none.</summary>
        Public Shared Function GetFieldValue(conn As ADODB.Connection, sql As String) As Object
            Return conn.ExecuteScalar(sql)
        End Function

        ''' <summary>The local database named after the file: a second MariaDB database on the main server.</summary>
        Public Shared Function GetMDBConn(file As String, Optional create As Boolean = True) As ADODB.Connection
            Dim cs As New MySqlConnector.MySqlConnectionStringBuilder(Env.Current.oConn.ConnectionString)
            cs.Database = IO.Path.GetFileName(file).Replace(".", "_")
            Return New ADODB.Connection(cs.ConnectionString)
        End Function

    End Class

End Namespace
