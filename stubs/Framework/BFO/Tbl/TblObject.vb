' Stand-in for the host framework's table-class base: a class of namespace BFO.Tbl is a table of
' the same name, its public fields are the table's columns, and a row is loaded by a key column.
Imports System.Data.Common
Imports System.Reflection

Namespace BFO.Tbl

    Public MustInherit Class TblObject

        ''' <summary>The table: the name of the table class (the one right under TblObject) this object is.</summary>
        Protected ReadOnly Property TableName As String
            Get
                Dim t As Type = Me.GetType
                Do While t.BaseType IsNot GetType(TblObject)
                    t = t.BaseType
                Loop
                Return t.Name
            End Get
        End Property

        ''' <summary>
        ''' Lets a derived class read more columns. The load calls it first with reader Nothing,
        ''' to take the ",col,..." text it appends to its select list, and then, after the row is
        ''' read, with the reader and the index of the last column of its own list.
        ''' </summary>
        Protected Overridable Function AppendMoreFields(ByRef appendFields As String, reader As DbDataReader, prevLastIndex As Integer) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Loads the row by the first of keyFields that is set on this object (a number above 0,
        ''' a text not empty). False when none is set or no row matches.
        ''' </summary>
        Protected Function LoadByFirstKey(conn As ADODB.Connection, columns As String, ParamArray keyFields() As String) As Boolean
            For Each key In keyFields
                Dim v = GetField(key)
                If IsKeySet(v) Then Return LoadWhere(conn, columns, key & "=@p0", v)
            Next
            Return False
        End Function

        ''' <summary>
        ''' Reads the first row of the table matching where (values as @p0...) into the fields named
        ''' by columns, then lets AppendMoreFields read its own columns. False when no row matches.
        ''' </summary>
        Protected Function LoadWhere(conn As ADODB.Connection, columns As String, where As String, ParamArray params() As Object) As Boolean
            Dim more As String = ""
            AppendMoreFields(more, Nothing, -1)
            Dim cols = columns.Split(","c)
            Dim dt = conn.ExecuteTable(String.Format("select {0}{1} from {2} where {3} limit 1", columns, If(more, ""), TableName, where), True, params)
            If dt.Rows.Count = 0 Then Return False
            For i = 0 To cols.Length - 1
                SetField(cols(i).Trim, dt.Rows(0)(i))
            Next
            Using reader = dt.CreateDataReader()
                reader.Read()
                AppendMoreFields(more, reader, cols.Length - 1)
            End Using
            Return True
        End Function

        Private Function FindField(name As String) As FieldInfo
            Return Me.GetType.GetField(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        Private Function GetField(name As String) As Object
            Dim f = FindField(name)
            Return If(f Is Nothing, Nothing, f.GetValue(Me))
        End Function

        ''' <summary>Sets the public field of that column; a NULL gives the type's empty value.</summary>
        Private Sub SetField(name As String, value As Object)
            Dim f = FindField(name)
            If f Is Nothing Then Return
            Dim t = f.FieldType
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                f.SetValue(Me, If(t.IsValueType, Activator.CreateInstance(t), Nothing))
            ElseIf t Is GetType(Boolean) Then
                f.SetValue(Me, InputUtil.ToDbl(value) <> 0)
            ElseIf t.IsEnum Then
                f.SetValue(Me, [Enum].ToObject(t, InputUtil.ToInt(value)))
            Else
                f.SetValue(Me, Convert.ChangeType(value, t, Globalization.CultureInfo.InvariantCulture))
            End If
        End Sub

        Private Shared Function IsKeySet(v As Object) As Boolean
            If v Is Nothing Then Return False
            If TypeOf v Is String Then Return CStr(v) <> ""
            Return InputUtil.ToDbl(v) > 0
        End Function
    End Class

End Namespace
