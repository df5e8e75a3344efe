' Stand-in for the host framework's ADODB recordset: a DataTable with a cursor, an ADO-style
' Filter and Sort (both over DefaultView) and Fields of the current row.
Namespace ADODB

    Public Enum DataTypeEnum
        adEmpty = 0
        adInteger = 3
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adDecimal = 14
        adBigInt = 20
        adBinary = 128
        adChar = 129
        adWChar = 130
        adNumeric = 131
        adDBTimeStamp = 135
        adVarChar = 200
        adLongVarChar = 201
        adVarWChar = 202
        adLongVarWChar = 203
        adVarBinary = 204
    End Enum

    Public Class Field
        Private ReadOnly m_Rs As Recordset
        Private ReadOnly m_Col As DataColumn
        Friend Sub New(rs As Recordset, col As DataColumn)
            m_Rs = rs
            m_Col = col
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Col.ColumnName
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                ' Every string column reports adVarWChar here, whereas ADO reports the provider's
                ' own type, such as adVarChar or adChar; types not mapped fall to adVarBinary.
                Select Case System.Type.GetTypeCode(m_Col.DataType)
                    Case TypeCode.String, TypeCode.Char : Return DataTypeEnum.adVarWChar
                    Case TypeCode.Int16, TypeCode.Int32, TypeCode.Byte, TypeCode.SByte, TypeCode.UInt16 : Return DataTypeEnum.adInteger
                    Case TypeCode.Int64, TypeCode.UInt32, TypeCode.UInt64 : Return DataTypeEnum.adBigInt
                    Case TypeCode.Double, TypeCode.Single : Return DataTypeEnum.adDouble
                    Case TypeCode.Decimal : Return DataTypeEnum.adNumeric
                    Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
                    Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                    Case Else : Return DataTypeEnum.adVarBinary
                End Select
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim r = m_Rs.CurrentRow
                Return If(r Is Nothing, Nothing, r(m_Col))
            End Get
            Set(v As Object)
                m_Rs.CurrentRow(m_Col) = v
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly m_Rs As Recordset
        Friend Sub New(rs As Recordset)
            m_Rs = rs
        End Sub

        Default Public ReadOnly Property Item(index As Object) As Field
            Get
                ' An unknown name gives a Field over Nothing here, which fails only when it is
                ' used, unlike ADO, which raises an error at lookup.
                If TypeOf index Is String Then Return New Field(m_Rs, m_Rs.Columns(CStr(index)))
                Return New Field(m_Rs, m_Rs.Columns(CInt(index)))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Rs.Columns.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Field)
            For Each c As DataColumn In m_Rs.Columns
                list.Add(New Field(m_Rs, c))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Recordset
        Inherits DataTable
        Implements IDisposable

        Private m_Pos As Integer

        ''' <summary>The rows the cursor walks: the table seen through Filter and Sort.</summary>
        Public ReadOnly Property ViewRows As List(Of DataRow)
            Get
                Dim list As New List(Of DataRow)
                For Each v As DataRowView In DefaultView
                    list.Add(v.Row)
                Next
                Return list
            End Get
        End Property

        Public ReadOnly Property CurrentRow As DataRow
            Get
                Dim rows = ViewRows
                If m_Pos < 0 OrElse m_Pos >= rows.Count Then Return Nothing
                Return rows(m_Pos)
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' Always the row count, unlike ADO, which can return -1 for a forward-only cursor.
                Return DefaultView.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return m_Pos >= DefaultView.Count
            End Get
        End Property

        Public Sub MoveFirst()
            m_Pos = 0
        End Sub

        Public Sub MoveNext()
            ' No check at EOF here, unlike ADO, which raises an error on MoveNext past the last
            ' record; Field.Value then gives Nothing instead of an error.
            m_Pos += 1
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        ''' <summary>ADO filter text; "" or Nothing clears it. The cursor goes back to the first row.</summary>
        Public Property Filter As Object
            Get
                Return DefaultView.RowFilter
            End Get
            Set(value As Object)
                ' Any value that is not a string, including ADO's FilterGroupEnum constants,
                ' clears the filter here instead of selecting those record groups.
                If value Is Nothing OrElse TypeOf value IsNot String Then
                    DefaultView.RowFilter = ""
                Else
                    DefaultView.RowFilter = CStr(value)
                End If
                m_Pos = 0
            End Set
        End Property

        Public Property Sort As String
            Get
                Return DefaultView.Sort
            End Get
            Set(value As String)
                DefaultView.Sort = value
                m_Pos = 0
            End Set
        End Property

        ''' <summary>The current row's value as text ("" when there is none).</summary>
        Public Function Txt(name As String) As String
            Dim r = CurrentRow
            If r Is Nothing OrElse Not Columns.Contains(name) OrElse IsDBNull(r(name)) Then Return ""
            Dim v = r(name)
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            Return CStr(v)
        End Function

        ''' <summary>The current row's value by column index as text.</summary>
        Public Function Txt(index As Integer) As String
            Return Txt(Columns(index).ColumnName)
        End Function

        Public Function Int(index As Integer) As Integer
            Return Int(Columns(index).ColumnName)
        End Function

        Public Function Int(name As String) As Integer
            Dim r = CurrentRow
            If r Is Nothing OrElse Not Columns.Contains(name) Then Return 0
            Return BFO.InputUtil.ToInt(r(name))
        End Function

        Public Function Dbl(name As String) As Double
            Dim r = CurrentRow
            If r Is Nothing OrElse Not Columns.Contains(name) Then Return 0
            Return BFO.InputUtil.ToDbl(r(name))
        End Function

        ''' <summary>The current row's value by index, or by name when the index is -1; def when empty.</summary>
        Public Function GetValue(Of T)(index As Integer, name As String, def As T) As T
            Dim r = CurrentRow
            If r Is Nothing Then Return def
            Dim v As Object
            If index >= 0 Then
                v = r(index)
            ElseIf Columns.Contains(name) Then
                v = r(name)
            Else
                Return def
            End If
            If v Is Nothing OrElse IsDBNull(v) Then Return def
            Return CType(Convert.ChangeType(v, GetType(T)), T)
        End Function

        ''' <summary>Escapes text for a LIKE in Filter: the wildcards and brackets are bracketed, quotes doubled.</summary>
        Public Shared Function ValidLike(s As String) As String
            If s Is Nothing Then Return ""
            Dim sb As New Text.StringBuilder
            For Each c In s
                Select Case c
                    Case "["c, "]"c, "%"c, "*"c
                        sb.Append("["c).Append(c).Append("]"c)
                    Case "'"c
                        sb.Append("''")
                    Case Else
                        sb.Append(c)
                End Select
            Next
            Return sb.ToString
        End Function

        Public Shadows Sub Dispose() Implements IDisposable.Dispose
            MyBase.Dispose()
        End Sub
    End Class

End Namespace
