' Stand-in for the host framework's ADODB connection class (a .NET class, not COM). It talks to
' MariaDB through MySqlConnector, in sql_mode MSSQL, and rewrites the few T-SQL forms that the
' plug-ins' SQL uses (see TSql.Rewrite).
Imports System.Data.Common
Imports MySqlConnector

Namespace ADODB

    Public Class ConnectionProperties
        Public Property AcctName As String = ""
    End Class

    Public Class Connection
        ''' <summary>The database kinds the SQL builders accept; the stand-in always talks to MariaDB.</summary>
        Public Enum EDBType
            [Default] = -1
        End Enum

        Public ReadOnly Property ConnectionString As String
        Public ReadOnly Property Properties As New ConnectionProperties
        Private m_Conn As MySqlConnection
        Private m_Trans As MySqlTransaction

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>The open MariaDB connection; opened on first use.</summary>
        Public Function Db() As MySqlConnection
            If m_Conn Is Nothing OrElse m_Conn.State <> ConnectionState.Open Then
                m_Conn = New MySqlConnection(ConnectionString)
                m_Conn.Open()
                Using cmd As New MySqlCommand("SET SESSION sql_mode='MSSQL'", m_Conn)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return m_Conn
        End Function

        ''' <summary>A command on this connection (and its open transaction); the SQL is rewritten.</summary>
        Public Function CreateCommand(sql As String, ParamArray params() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(TSql.Rewrite(sql), Db(), m_Trans)
            For i = 0 To params.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(params(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery(sql As String, ParamArray params() As Object) As Integer
            ' One command at a time: a form's worker thread shares the connection (the COM
            ' connection serialised such calls on its thread).
            SyncLock Me
                Using cmd = CreateCommand(sql, params)
                    Return cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        ''' <summary>First column of the first row; Nothing when there is no row or the value is NULL.</summary>
        Public Function ExecuteScalar(sql As String, ParamArray params() As Object) As Object
            SyncLock Me
                Using cmd = CreateCommand(sql, params)
                    Dim v = cmd.ExecuteScalar()
                    If v Is DBNull.Value Then Return Nothing
                    Return v
                End Using
            End SyncLock
        End Function

        ''' <summary>A reader over a copy of the rows, so other commands may run while it is open.</summary>
        Public Function ExecuteReader(sql As String, Optional closeConnection As Boolean = False) As DbDataReader
            Return ExecuteTable(sql).CreateDataReader()
        End Function

        ''' <summary>The rows of sql; params, when an Object(), are its values @p0, @p1...</summary>
        Public Function ExecuteTable(sql As String, Optional withSchema As Boolean = True, Optional params As Object = Nothing) As DataTable
            Dim dt As New DataTable
            Fill(dt, sql, If(TryCast(params, Object()), New Object() {}))
            Return dt
        End Function

        Public Function Execute(sql As String) As Recordset
            Dim rs As New Recordset
            Fill(rs, sql, New Object() {})
            rs.MoveFirst()
            Return rs
        End Function

        ''' <summary>Loads the rows of sql into table, whose columns then take any value (the callers edit them).</summary>
        Private Sub Fill(table As DataTable, sql As String, params As Object())
            SyncLock Me
                Using cmd = CreateCommand(sql, params), rd = cmd.ExecuteReader()
                    table.Load(rd)
                End Using
            End SyncLock
            For Each c As DataColumn In table.Columns
                c.ReadOnly = False
                c.AllowDBNull = True
                c.AutoIncrement = False
                c.MaxLength = -1
            Next
            table.Constraints.Clear()
            table.PrimaryKey = Nothing
        End Sub

        Public Sub BeginTrans(Optional name As Object = Nothing, Optional level As IsolationLevel = IsolationLevel.ReadCommitted)
            m_Trans = Db().BeginTransaction(level)
        End Sub

        Public Sub CommitTrans()
            If m_Trans IsNot Nothing Then m_Trans.Commit()
            m_Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            If m_Trans IsNot Nothing Then m_Trans.Rollback()
            m_Trans = Nothing
        End Sub

        Public Sub Close()
            ' Not while a worker thread's command still reads from it.
            SyncLock Me
                If m_Conn IsNot Nothing Then m_Conn.Dispose()
                m_Conn = Nothing
            End SyncLock
        End Sub
    End Class

End Namespace
