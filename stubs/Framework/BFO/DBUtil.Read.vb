' Stand-in for the host framework's DBUtil readers: server time, first row / all rows as
' dictionaries, recordsets and readers over the ADODB stand-in connection.
Imports System.Data.Common

Namespace BFO

    Partial Public Class DBUtil

        ''' <summary>The database server's clock.</summary>
        Public Shared Function GetDBDateTime(conn As ADODB.Connection) As DateTime
            Dim v = conn.ExecuteScalar("select NOW(3)")
            If TypeOf v Is MySqlConnector.MySqlDateTime Then Return CType(v, MySqlConnector.MySqlDateTime).GetDateTime()
            Return CDate(v)
        End Function

        ''' <summary>
        ''' Compares this machine's clock with the server's; a difference above maxDiffMs is shown and
        ''' logged. True when the clocks agree.
        ''' </summary>
        Public Shared Function CheckClientDateTime(conn As ADODB.Connection, maxDiffMs As Integer) As Boolean
            Dim diff = (DateTime.Now - GetDBDateTime(conn)).TotalMilliseconds
            If Math.Abs(diff) <= maxDiffMs Then Return True
            Toast.ShowWarning(String.Format("本机时间与服务器时间相差 {0:0} 秒，请校准本机时间。", diff / 1000), 5000, True)
            Return False
        End Function

        ''' <summary>True when the query gives at least one row.</summary>
        Public Shared Function HasFieldValue(conn As ADODB.Connection, sql As String) As Boolean
            Using rd = conn.ExecuteReader(sql)
                Return rd.Read()
            End Using
        End Function

        ''' <summary>The first row as a dictionary (column name to value), or Nothing when there is none.</summary>
        Public Shared Function GetFieldValues(conn As ADODB.Connection, sql As String) As Dictionary
            Dim dt = conn.ExecuteTable(sql)
            If dt.Rows.Count = 0 Then Return Nothing
            Return RowToDict(dt.Rows(0), Nothing)
        End Function

        ''' <summary>The first row as a dictionary; an empty dictionary when there is none.</summary>
        Public Shared Function PackageRecord(conn As ADODB.Connection, sql As String) As Dictionary
            Return If(GetFieldValues(conn, sql), New Dictionary)
        End Function

        ''' <summary>
        ''' The recordset's current row as a dictionary (Nothing at EOF). colSeq lists the column
        ''' indexes to take; when Nothing it is filled with all of them, for the next calls to reuse.
        ''' </summary>
        Public Shared Function PackageRecord(rs As ADODB.Recordset, ByRef colSeq As List(Of Integer)) As Dictionary
            Dim r = rs.CurrentRow
            If r Is Nothing Then Return Nothing
            If colSeq Is Nothing Then colSeq = Enumerable.Range(0, rs.Columns.Count).ToList()
            Return RowToDict(r, colSeq)
        End Function

        ''' <summary>Every row the recordset shows (its Filter and Sort applied), as dictionaries.</summary>
        Public Shared Function PackageRecordset(rs As ADODB.Recordset, Optional colSeq As List(Of Integer) = Nothing) As Vector
            Dim v As New Vector
            If rs Is Nothing Then Return v
            For Each r In rs.ViewRows
                v.Add(RowToDict(r, colSeq))
            Next
            Return v
        End Function

        Private Shared Function RowToDict(r As DataRow, colSeq As List(Of Integer)) As Dictionary
            Dim cols = r.Table.Columns
            Dim d As New Dictionary(cols.Count)
            If colSeq Is Nothing Then colSeq = Enumerable.Range(0, cols.Count).ToList()
            For Each i In colSeq
                Dim v = r(i)
                d(cols(i).ColumnName) = If(TypeOf v Is DBNull, Nothing, v)
            Next
            Return d
        End Function

        ''' <summary>The query's rows as a recordset at its first row; wantBreak (an abortable read in the host) is not needed here.</summary>
        Public Shared Function GetRecordSet(conn As ADODB.Connection, sql As String, Optional wantBreak As Boolean = False) As ADODB.Recordset
            Return conn.Execute(sql)
        End Function

        Public Shared Sub DisposeRecordset(rs As ADODB.Recordset)
            If rs IsNot Nothing Then rs.Dispose()
        End Sub

        ''' <summary>A reader over the query's rows (the caller disposes it).</summary>
        Public Shared Function GetDataReader(conn As ADODB.Connection, sql As String, Optional wantBreak As Boolean = False) As DbDataReader
            Return conn.ExecuteReader(sql)
        End Function

    End Class

End Namespace
