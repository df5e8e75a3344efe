' Stand-in for the host framework's DateUtil: date arithmetic, parsing of times of day, and dates
' as the text the ERP's SQL and labels use.
Namespace BFO

    Public NotInheritable Class DateUtil

        Private Sub New()
        End Sub

        Public Shared Function AddDay(d As DateTime, days As Integer) As DateTime
            Return d.AddDays(days)
        End Function

        ''' <summary>A time of day in the given format ("H:mm"), spaces trimmed, on today's date.</summary>
        Public Shared Function TryParse(s As String, format As String, ByRef d As DateTime) As Boolean
            Dim t As DateTime
            If s Is Nothing OrElse Not DateTime.TryParseExact(s.Trim, format, Globalization.CultureInfo.InvariantCulture,
                                                              Globalization.DateTimeStyles.None, t) Then Return False
            d = DateTime.Today.Add(t.TimeOfDay)
            Return True
        End Function

        ''' <summary>True for a date value, or text that reads as a whole date (year, month and day).</summary>
        Public Shared Function IsDate_Full(v As Object) As Boolean
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return False
            If TypeOf v Is DateTime Then Return True
            Dim s = CStr(v).Trim
            Dim d As DateTime
            Return s.Length >= 8 AndAlso DateTime.TryParse(s, d) AndAlso
                   System.Text.RegularExpressions.Regex.IsMatch(s, "^\d{4}[-/.]\d{1,2}[-/.]\d{1,2}")
        End Function

        ''' <summary>True for an unset date (Nothing/MinValue, or the 1900 placeholder).</summary>
        Public Shared Function IsEmpty(d As DateTime) As Boolean
            Return d.Year <= 1900
        End Function

        Public Shared Function ToStyleStr(d As DateTime, format As String) As String
            Return d.ToString(format, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The date as SQL text: "yyyy-MM-dd", with " HH:mm:ss" when it carries a time.</summary>
        Public Shared Function ToDateStr(d As DateTime) As String
            If d.TimeOfDay = TimeSpan.Zero Then Return ToStyleStr(d, "yyyy-MM-dd")
            Return ToDateTimeStr(d)
        End Function

        Public Shared Function ToDateTimeStr(d As DateTime) As String
            Return ToStyleStr(d, "yyyy-MM-dd HH:mm:ss")
        End Function

        ''' <summary>A span as "HH:mm:ss" (hours may pass 24).</summary>
        Public Shared Function ToTimeStr(ts As TimeSpan) As String
            Dim sign = If(ts < TimeSpan.Zero, "-", "")
            ts = ts.Duration
            Return String.Format("{0}{1:00}:{2:00}:{3:00}", sign, Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds)
        End Function

        ''' <summary>The first second of the day, as SQL text.</summary>
        Public Shared Function GetOneDayStart(d As DateTime) As String
            Return ToStyleStr(d.Date, "yyyy-MM-dd 00:00:00")
        End Function

        ''' <summary>The last second of the day, as SQL text.</summary>
        Public Shared Function GetOneDayEnd(d As DateTime) As String
            Return ToStyleStr(d.Date, "yyyy-MM-dd 23:59:59")
        End Function
    End Class

End Namespace
