''' <summary>
''' Typed reads of one column of a DataRow or of the current row of a data reader, by index or by
''' name. A NULL (DBNull) or missing value gives the default, which is 0, "" or Date.MinValue when
''' the caller passes none.
''' </summary>
Module DBModule

    ''' <summary>
    ''' A bad index is not checked here, so it raises the DataRow's own exception instead of giving
    ''' the default.
    ''' </summary>
    Private Function ValueOf(row As DataRow, index As Integer) As Object
        Return row(index)
    End Function

    ''' <summary>
    ''' The Contains check turns a missing column into Nothing, which IsNull then maps to the
    ''' caller's default instead of an exception.
    ''' </summary>
    Private Function ValueOf(row As DataRow, name As String) As Object
        If Not row.Table.Columns.Contains(name) Then Return Nothing
        Return row(name)
    End Function

    ''' <summary>
    ''' For a SQL NULL, GetValue returns DBNull.Value, which IsNull treats the same as Nothing.
    ''' </summary>
    Private Function ValueOf(rd As IDataRecord, index As Integer) As Object
        Return rd.GetValue(index)
    End Function

    ''' <summary>
    ''' The search is linear and ignores case, so "fqty" finds a column named "FQty". With duplicate
    ''' names the first match wins, and no match gives Nothing, which becomes the default.
    ''' </summary>
    Private Function ValueOf(rd As IDataRecord, name As String) As Object
        For i As Integer = 0 To rd.FieldCount - 1
            If String.Equals(rd.GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return rd.GetValue(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Both absence cases count as null: Nothing (a missing column) and DBNull (a NULL value).
    ''' </summary>
    Private Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    ''' <summary>
    ''' Text is parsed as a Double and then rounded with CInt, which rounds halves to even: "12.7"
    ''' gives 13, "2.5" gives 2 and "3.5" gives 4. Blank or unparsable text gives def. True maps to
    ''' 1. Any other type goes through Convert.ToInt32, which throws when the value is out of range.
    ''' </summary>
    Private Function ToInt(v As Object, def As Integer) As Integer
        If IsNull(v) Then Return def
        If TypeOf v Is String Then
            Dim d As Double
            If Double.TryParse(DirectCast(v, String).Trim(), d) Then Return CInt(d)
            Return def
        End If
        If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), 1, 0)
        Return Convert.ToInt32(v)
    End Function

    ''' <summary>
    ''' Any non-null value is converted with Convert.ToString, so numbers and dates come out in the
    ''' current culture's format.
    ''' </summary>
    Private Function ToTxt(v As Object, def As String) As String
        If IsNull(v) Then Return def
        Return Convert.ToString(v)
    End Function

    ''' <summary>
    ''' Text is trimmed and parsed in the current culture, so " 1.5 " gives 1.5. Text that fails to
    ''' parse gives def instead of throwing. Non-text values go through Convert.ToDecimal.
    ''' </summary>
    Private Function ToDec(v As Object, def As Decimal) As Decimal
        If IsNull(v) Then Return def
        If TypeOf v Is String Then
            Dim d As Decimal
            If Decimal.TryParse(DirectCast(v, String).Trim(), d) Then Return d
            Return def
        End If
        Return Convert.ToDecimal(v)
    End Function

    ''' <summary>
    ''' This follows the same rules as ToDec, with Double parsing and conversion.
    ''' </summary>
    Private Function ToDbl(v As Object, def As Double) As Double
        If IsNull(v) Then Return def
        If TypeOf v Is String Then
            Dim d As Double
            If Double.TryParse(DirectCast(v, String).Trim(), d) Then Return d
            Return def
        End If
        Return Convert.ToDouble(v)
    End Function

    ''' <summary>
    ''' A Date value is returned unchanged. Any other value is turned into text and parsed in the
    ''' current culture, and text that does not parse gives def.
    ''' </summary>
    Private Function ToDate(v As Object, def As Date) As Date
        If IsNull(v) Then Return def
        If TypeOf v Is Date Then Return DirectCast(v, Date)
        Dim d As Date
        If Date.TryParse(Convert.ToString(v), d) Then Return d
        Return def
    End Function

    ''' <summary>
    ''' Each public overload below only pairs a ValueOf lookup with a converter. The by-name DataRow
    ''' and IDataRecord forms give the default for a missing column, while the by-index forms do
    ''' not.
    ''' </summary>
    Public Function IntD(row As DataRow, index As Integer, Optional def As Integer = 0) As Integer
        Return ToInt(ValueOf(row, index), def)
    End Function
    Public Function IntD(row As DataRow, name As String, Optional def As Integer = 0) As Integer
        Return ToInt(ValueOf(row, name), def)
    End Function
    Public Function IntD(rd As IDataRecord, index As Integer, Optional def As Integer = 0) As Integer
        Return ToInt(ValueOf(rd, index), def)
    End Function
    Public Function IntD(rd As IDataRecord, name As String, Optional def As Integer = 0) As Integer
        Return ToInt(ValueOf(rd, name), def)
    End Function

    Public Function TxtD(row As DataRow, index As Integer, Optional def As String = "") As String
        Return ToTxt(ValueOf(row, index), def)
    End Function
    Public Function TxtD(row As DataRow, name As String, Optional def As String = "") As String
        Return ToTxt(ValueOf(row, name), def)
    End Function
    Public Function TxtD(rd As IDataRecord, index As Integer, Optional def As String = "") As String
        Return ToTxt(ValueOf(rd, index), def)
    End Function
    Public Function TxtD(rd As IDataRecord, name As String, Optional def As String = "") As String
        Return ToTxt(ValueOf(rd, name), def)
    End Function

    Public Function DecD(row As DataRow, index As Integer, Optional def As Decimal = 0D) As Decimal
        Return ToDec(ValueOf(row, index), def)
    End Function
    Public Function DecD(row As DataRow, name As String, Optional def As Decimal = 0D) As Decimal
        Return ToDec(ValueOf(row, name), def)
    End Function
    Public Function DecD(rd As IDataRecord, index As Integer, Optional def As Decimal = 0D) As Decimal
        Return ToDec(ValueOf(rd, index), def)
    End Function
    Public Function DecD(rd As IDataRecord, name As String, Optional def As Decimal = 0D) As Decimal
        Return ToDec(ValueOf(rd, name), def)
    End Function

    Public Function DblD(row As DataRow, index As Integer, Optional def As Double = 0) As Double
        Return ToDbl(ValueOf(row, index), def)
    End Function
    Public Function DblD(row As DataRow, name As String, Optional def As Double = 0) As Double
        Return ToDbl(ValueOf(row, name), def)
    End Function
    Public Function DblD(rd As IDataRecord, index As Integer, Optional def As Double = 0) As Double
        Return ToDbl(ValueOf(rd, index), def)
    End Function
    Public Function DblD(rd As IDataRecord, name As String, Optional def As Double = 0) As Double
        Return ToDbl(ValueOf(rd, name), def)
    End Function

    Public Function DateD(row As DataRow, index As Integer, Optional def As Date = Nothing) As Date
        Return ToDate(ValueOf(row, index), def)
    End Function
    Public Function DateD(row As DataRow, name As String, Optional def As Date = Nothing) As Date
        Return ToDate(ValueOf(row, name), def)
    End Function
    Public Function DateD(rd As IDataRecord, index As Integer, Optional def As Date = Nothing) As Date
        Return ToDate(ValueOf(rd, index), def)
    End Function
    Public Function DateD(rd As IDataRecord, name As String, Optional def As Date = Nothing) As Date
        Return ToDate(ValueOf(rd, name), def)
    End Function

    ''' <summary>
    ''' A date as SQL text. With no format the full date and time is written, "yyyy-MM-dd
    ''' HH:mm:ss", which the database compares with its datetime columns.
    ''' </summary>
    Public Function DateFmt(value As Date, format As String) As String
        ' An empty format and Nothing both select the full pattern. Any other format is used as
        ' given, so "yyyy-MM-dd" drops the time.
        If String.IsNullOrEmpty(format) Then format = "yyyy-MM-dd HH:mm:ss"
        ' InvariantCulture keeps the digits and the "-" and ":" separators fixed, whatever the
        ' machine's regional settings are.
        Return value.ToString(format, Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
