' Stand-in for the host framework's DBUtil writing members: SQL builders (insert, update, delete),
' inserts that give back the new key, temporary tables and added columns, over the ADODB
' stand-in connection. The builders give SQL text, so their values are written as escaped
' literals for MariaDB.
Imports System.Globalization

Namespace BFO

    Partial Public Class DBUtil

        ''' <summary>How the key of an insert is found.</summary>
        Public Enum EIncrementType
            ''' <summary>The table's own AUTO_INCREMENT key; the new value is read back after the insert.</summary>
            Local = 0
            ''' <summary>The key is given by the writer: the table's highest key plus one per row.</summary>
            Max_Increment = 1
        End Enum

        ''' <summary>The key column of an insert and, after it, the key of the new row.</summary>
        Public Class AutoIncrement
            Public Table As String
            Public FMKey As String
            Public IncrementType As EIncrementType
            Public LastInsertInt As Integer

            Public Sub New(table As String, Optional FMKey As String = Nothing, Optional type As EIncrementType = EIncrementType.Local)
                Me.Table = table
                Me.FMKey = FMKey
                Me.IncrementType = type
            End Sub
        End Class

        ''' <summary>Runs an insert; the key of the new row goes to inc.LastInsertInt. Returns the rows inserted.</summary>
        Public Shared Function ExecuteInsert(conn As ADODB.Connection, sql As String, inc As AutoIncrement) As Integer
            Dim n = conn.ExecuteNonQuery(sql)
            If inc IsNot Nothing Then
                inc.LastInsertInt = If(n > 0, InputUtil.ToInt(conn.ExecuteScalar("select LAST_INSERT_ID()")), 0)
            End If
            Return n
        End Function

        ''' <summary>The table's columns (an empty table that has them).</summary>
        Public Shared Function GetTableSchema(conn As ADODB.Connection, table As String) As DataTable
            Dim dt = conn.ExecuteTable("select * from " & table & " where 1=0")
            dt.TableName = table
            Return dt
        End Function

        ''' <summary>
        ''' An insert of the values of a row. keyFields (Nothing items skipped) are left out unless
        ''' withKeys, as are excludeFields; with schemaOnly, so are names that are not columns of
        ''' schema.
        ''' </summary>
        Public Shared Function GetSql_Insert(values As Dictionary, schema As DataTable, keyFields As String(), excludeFields As String(),
                                             withKeys As Boolean, schemaOnly As Boolean) As InsertBuilder
            Dim skip As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If Not withKeys AndAlso keyFields IsNot Nothing Then skip.UnionWith(keyFields.Where(Function(k) k IsNot Nothing))
            If excludeFields IsNot Nothing Then skip.UnionWith(excludeFields.Where(Function(k) k IsNot Nothing))
            Dim b As New InsertBuilder(schema.TableName, Nothing)
            For Each kv In values
                If skip.Contains(kv.Key) Then Continue For
                If schemaOnly AndAlso Not schema.Columns.Contains(kv.Key) Then Continue For
                b.Value(kv.Key, kv.Value)
            Next
            Return b
        End Function

        ''' <summary>A value as a MariaDB literal: text quoted, a date as 'yyyy-MM-dd HH:mm:ss', Nothing as NULL.</summary>
        Private Shared Function SqlLiteral(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return "NULL"
            If TypeOf value Is String OrElse TypeOf value Is Char Then
                Return "'" & CStr(value).Replace("\", "\\").Replace("'", "''") & "'"
            End If
            If TypeOf value Is DateTime Then
                If CDate(value) = DateTime.MinValue Then Return "NULL"
                Return "'" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
            End If
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            If TypeOf value Is [Enum] Then Return CLng(value).ToString(CultureInfo.InvariantCulture)
            If TypeOf value Is IConvertible Then Return Convert.ToDecimal(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            Return "'" & value.ToString.Replace("\", "\\").Replace("'", "''") & "'"
        End Function

        ''' <summary>A number as a literal; text is read as a number, Nothing is NULL.</summary>
        Private Shared Function NumLiteral(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return "NULL"
            If TypeOf value Is String Then Return CDec(InputUtil.ToDbl(value)).ToString(CultureInfo.InvariantCulture)
            Return SqlLiteral(value)
        End Function

        Private Shared Function TxtLiteral(value As Object, emptyAsNull As Boolean) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return If(emptyAsNull, "NULL", "''")
            Dim s = If(TypeOf value Is DateTime, CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), CStr(value))
            If emptyAsNull AndAlso s = "" Then Return "NULL"
            Return SqlLiteral(s)
        End Function

        ''' <summary>Column = literal pairs in the order they were given; a name given again replaces its value.</summary>
        Friend Class ColumnValues
            Friend ReadOnly Names As New List(Of String)
            Friend ReadOnly Literals As New List(Of String)

            Friend Sub Put(name As String, literal As String)
                Dim i = Names.FindIndex(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
                If i >= 0 Then
                    Literals(i) = literal
                Else
                    Names.Add(name)
                    Literals.Add(literal)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' An INSERT. With a dictionary, AllToSQL writes all its pairs; ToSQL writes the columns
        ''' given through Num/Txt/Time/TxtM (the last two may take their values from the dictionary).
        ''' </summary>
        Public Class InsertBuilder
            Public Table As String
            Private ReadOnly m_Dict As Dictionary
            Private ReadOnly m_Cols As New ColumnValues

            Public Sub New(table As String, Optional dict As Dictionary = Nothing)
                Me.Table = table
                m_Dict = dict
            End Sub

            Friend Sub Value(name As String, v As Object)
                m_Cols.Put(name, SqlLiteral(v))
            End Sub

            Public Function Num(name As String, value As Object) As InsertBuilder
                m_Cols.Put(name, NumLiteral(value))
                Return Me
            End Function

            Public Function Txt(name As String, value As Object, Optional emptyAsNull As Boolean = False) As InsertBuilder
                m_Cols.Put(name, TxtLiteral(value, emptyAsNull))
                Return Me
            End Function

            ''' <summary>Each named value of the dictionary, as text.</summary>
            Public Function TxtM(ParamArray names() As String) As InsertBuilder
                For Each n In names
                    Txt(n, If(m_Dict Is Nothing, Nothing, m_Dict(n)))
                Next
                Return Me
            End Function

            ''' <summary>A date; without value, the dictionary's value of that name.</summary>
            Public Function Time(name As String) As InsertBuilder
                Return Time(name, If(m_Dict Is Nothing, Nothing, m_Dict(name)))
            End Function

            Public Function Time(name As String, value As Object) As InsertBuilder
                If value IsNot Nothing AndAlso Not TypeOf value Is DateTime AndAlso Not TypeOf value Is DBNull AndAlso IsDate(value) Then value = CDate(value)
                m_Cols.Put(name, SqlLiteral(value))
                Return Me
            End Function

            ''' <summary>The database server's current time.</summary>
            Public Function Time_Now(name As String) As InsertBuilder
                m_Cols.Put(name, "NOW()")
                Return Me
            End Function

            Public Function ToSQL() As String
                Return String.Format("insert into {0}({1}) values({2})", Table, String.Join(",", m_Cols.Names), String.Join(",", m_Cols.Literals))
            End Function

            Public Function AllToSQL() As String
                If m_Dict IsNot Nothing Then
                    For Each kv In m_Dict
                        Value(kv.Key, kv.Value)
                    Next
                End If
                Return ToSQL()
            End Function
        End Class

        ''' <summary>
        ''' An UPDATE: Set takes the new values, Where the conditions (joined by "and"); the ToSQL of
        ''' either gives the whole statement. SetAllWhere sets every pair of the dictionary.
        ''' </summary>
        Public Class UpdateBuilder
            Public Table As String
            Private ReadOnly m_Dict As Dictionary
            Friend ReadOnly SetCols As New ColumnValues
            Friend ReadOnly Conditions As New List(Of String)
            Public ReadOnly [Set] As SetPart
            Public ReadOnly Where As WherePart

            Public Sub New(table As String, Optional dict As Dictionary = Nothing, Optional dbType As ADODB.Connection.EDBType = ADODB.Connection.EDBType.Default)
                Me.Table = table
                m_Dict = dict
                [Set] = New SetPart(Me)
                Where = New WherePart(Me)
            End Sub

            Public Function SetAllWhere() As WherePart
                If m_Dict IsNot Nothing Then
                    For Each kv In m_Dict
                        SetCols.Put(kv.Key, SqlLiteral(kv.Value))
                    Next
                End If
                Return Where
            End Function

            Public Function ToSQL() As String
                Dim sets As New List(Of String)
                For i = 0 To SetCols.Names.Count - 1
                    sets.Add(SetCols.Names(i) & "=" & SetCols.Literals(i))
                Next
                Dim sql = String.Format("update {0} set {1}", Table, String.Join(",", sets))
                If Conditions.Count > 0 Then sql &= " where " & String.Join(" and ", Conditions)
                Return sql
            End Function

            Public Class SetPart
                Private ReadOnly m_B As UpdateBuilder
                Friend Sub New(b As UpdateBuilder)
                    m_B = b
                End Sub

                Public ReadOnly Property Where As WherePart
                    Get
                        Return m_B.Where
                    End Get
                End Property

                Public Function Num(name As String, value As Object) As SetPart
                    m_B.SetCols.Put(name, NumLiteral(value))
                    Return Me
                End Function

                Public Function Txt(name As String, value As Object, Optional emptyAsNull As Boolean = False) As SetPart
                    m_B.SetCols.Put(name, TxtLiteral(value, emptyAsNull))
                    Return Me
                End Function

                ''' <summary>A date; an empty date (MinValue) is NULL.</summary>
                Public Function Time(name As String, value As DateTime) As SetPart
                    m_B.SetCols.Put(name, SqlLiteral(value))
                    Return Me
                End Function

                Public Function [Null](name As String) As SetPart
                    m_B.SetCols.Put(name, "NULL")
                    Return Me
                End Function

                Public Function ToSQL() As String
                    Return m_B.ToSQL
                End Function
            End Class

            Public Class WherePart
                Private ReadOnly m_B As UpdateBuilder
                Friend Sub New(b As UpdateBuilder)
                    m_B = b
                End Sub

                Public Function Num(name As String, value As Object) As WherePart
                    m_B.Conditions.Add(name & "=" & NumLiteral(value))
                    Return Me
                End Function

                ''' <summary>A condition given as SQL text.</summary>
                Public Function AndM(condition As String) As WherePart
                    If Not String.IsNullOrWhiteSpace(condition) Then m_B.Conditions.Add("(" & condition & ")")
                    Return Me
                End Function

                Public Function ToSQL() As String
                    Return m_B.ToSQL
                End Function
            End Class
        End Class

        ''' <summary>A DELETE of the rows matching every condition of Where.</summary>
        Public Class DeleteBuilder
            Public Table As String
            Friend ReadOnly Conditions As New List(Of String)
            Public ReadOnly Where As WherePart

            Public Sub New(table As String)
                Me.Table = table
                Where = New WherePart(Me)
            End Sub

            Public Class WherePart
                Private ReadOnly m_B As DeleteBuilder
                Friend Sub New(b As DeleteBuilder)
                    m_B = b
                End Sub

                Public Function Num(name As String, value As Object) As WherePart
                    m_B.Conditions.Add(name & "=" & NumLiteral(value))
                    Return Me
                End Function

                Public Function ToSQL() As String
                    If m_B.Conditions.Count = 0 Then Return "delete from " & m_B.Table
                    Return "delete from " & m_B.Table & " where " & String.Join(" and ", m_B.Conditions)
                End Function
            End Class
        End Class

        ''' <summary>Temporary tables of this connection's session, made from a query.</summary>
        Public Class TemporaryTable
            Private ReadOnly m_Conn As ADODB.Connection
            Private ReadOnly m_Tables As New List(Of Temporary)

            ''' <summary>options: the callers pass Nothing.</summary>
            Public Sub New(conn As ADODB.Connection, options As Object)
                m_Conn = conn
            End Sub

            Public Class Temporary
                Public TableName As String
            End Class

            ''' <summary>A temporary table (tmp_name) holding the rows of sql.</summary>
            Public Function CreateTemporaryTable(name As String, sql As String) As Temporary
                Dim t As New Temporary With {.TableName = "tmp_" & name}
                m_Conn.ExecuteNonQuery("drop temporary table if exists " & t.TableName)
                m_Conn.ExecuteNonQuery("create temporary table " & t.TableName & " as " & sql)
                m_Tables.Add(t)
                Return t
            End Function

            ''' <summary>
            ''' Copies the rows of the last temporary table into target (the columns both have).
            ''' With Max_Increment the key column gets target's highest key plus 1, 2... in key order.
            ''' </summary>
            Public Function InsertFromTemporaryTable(target As String, inc As AutoIncrement) As Integer
                Dim tmp = m_Tables(m_Tables.Count - 1).TableName
                Dim targetCols = GetTableSchema(m_Conn, target).Columns
                Dim cols As New List(Of String)
                For Each c As DataColumn In GetTableSchema(m_Conn, tmp).Columns
                    If targetCols.Contains(c.ColumnName) Then cols.Add(c.ColumnName)
                Next
                If inc IsNot Nothing AndAlso inc.IncrementType = EIncrementType.Max_Increment AndAlso Not String.IsNullOrEmpty(inc.FMKey) Then
                    Dim key = InputUtil.ToInt(m_Conn.ExecuteScalar(String.Format("select max({0}) from {1}", inc.FMKey, target)))
                    Dim oldKeys = m_Conn.ExecuteTable(String.Format("select {0} from {1} order by {0}", inc.FMKey, tmp))
                    For Each r As DataRow In oldKeys.Rows
                        key += 1
                        m_Conn.ExecuteNonQuery(String.Format("update {0} set {1}=@p0 where {1}=@p1", tmp, inc.FMKey), key, r(0))
                    Next
                End If
                Dim list = String.Join(",", cols)
                Dim n = m_Conn.ExecuteNonQuery(String.Format("insert into {0}({1}) select {1} from {2}", target, list, tmp))
                If inc IsNot Nothing AndAlso Not String.IsNullOrEmpty(inc.FMKey) Then
                    inc.LastInsertInt = InputUtil.ToInt(m_Conn.ExecuteScalar(String.Format("select max({0}) from {1}", inc.FMKey, tmp)))
                End If
                Return n
            End Function

            Public Sub DropTemporaryTables()
                For Each t In m_Tables
                    m_Conn.ExecuteNonQuery("drop temporary table if exists " & t.TableName)
                Next
                m_Tables.Clear()
            End Sub
        End Class

        ''' <summary>Adds columns to existing tables.</summary>
        Public Class AlterTable
            Private ReadOnly m_Conn As ADODB.Connection

            ''' <summary>options: the callers pass Nothing.</summary>
            Public Sub New(conn As ADODB.Connection, options As Object)
                m_Conn = conn
            End Sub

            ''' <summary>
            ''' Adds the column when the table lacks it; True when added. size -1 is the type's
            ''' default (for text, 255). isKey: the callers pass False.
            ''' </summary>
            Public Function TryAddOneCloumn(table As String, column As String, type As Type, size As Integer, allowNull As Boolean, isKey As Boolean) As Boolean
                If GetTableSchema(m_Conn, table).Columns.Contains(column) Then Return False
                Dim sqlType As String
                Select Case System.Type.GetTypeCode(type)
                    Case TypeCode.Int32, TypeCode.Int16 : sqlType = "int"
                    Case TypeCode.Decimal : sqlType = "decimal(28,10)"
                    Case TypeCode.Double : sqlType = "double"
                    Case TypeCode.DateTime : sqlType = "datetime"
                    Case Else : sqlType = String.Format("nvarchar({0})", If(size > 0, size, 255))
                End Select
                m_Conn.ExecuteNonQuery(String.Format("alter table {0} add {1} {2} {3}", table, column, sqlType, If(allowNull, "null", "not null")))
                Return True
            End Function
        End Class

    End Class

End Namespace
