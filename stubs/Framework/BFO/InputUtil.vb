' Stand-in for the host framework's InputUtil: lenient number conversion and formatting.
Namespace BFO

    Public Module InputUtil
        Public Function ToInt(v As Object) As Integer
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            Return CInt(Math.Round(ToDbl(v)))
        End Function

        Public Function ToDbl(v As Object) As Double
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
            If TypeOf v Is String Then
                Dim d As Double
                If Double.TryParse(CStr(v).Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return d
                Return Val(v)
            End If
            Try
                Return Convert.ToDouble(v)
            Catch
                Return 0
            End Try
        End Function

        Public Function FormatPercent(v As Double) As String
            Return (v * 100).ToString("0.##") & "%"
        End Function

        ''' <summary>The items joined by sep, each formatted by fmt (e.g. "'{0}'") when one is given.</summary>
        Public Function StrJoin(Of T)(items As IEnumerable(Of T), Optional sep As String = ",", Optional fmt As String = Nothing) As String
            Return String.Join(sep, items.Select(Function(x) If(String.IsNullOrEmpty(fmt), Convert.ToString(x), String.Format(fmt, x))))
        End Function

        ''' <summary>The value cut to the host's decimal places for amounts and hours (2): 35 seconds are 0 hours, 36 are 0.01.</summary>
        Public Function GetDecimalFmt(v As Decimal) As Decimal
            Return Math.Truncate(v * 100) / 100
        End Function
    End Module

End Namespace
