' Classifies a moment as office time, overtime or closing time from the shift settings in the
' system properties. Each time setting holds up to three comma-separated times per shift, with '|'
' between the day and night lists, and a third setting holds auto-pause flags per window.
' GetWorkTimeStatus resolves the shift, builds three windows and tests them in order, then returns
' the remaining span and office end through ByRef arguments.
Imports BFO

''' <summary>
''' Windows one and two give OfficeTime and the third gives OverTime. Anything else, including
''' missing or unparsable settings, gives ClosingTime.
''' </summary>
Public Enum ETimeStatus
    OfficeTime = 1
    OverTime = 2
    ClosingTime = 3
End Enum
Public Enum ETimeMode
    Unknown = 0
    Day = 1
    Night = 2
End Enum

Public Class modWorkTime

    '工作时间扩展方法
    '获取时间状态文本
    Public Shared Function GetWorkTimeStatusStr(ByVal mode As ETimeMode, ByVal status As ETimeStatus) As String
        ' With a day/night split, the label is the shift prefix plus the status; for example,
        ' Night and OverTime give 夜班加班. Unknown mode adds no prefix.
        If HasNightTime() Then
            Dim strMode As String = String.Empty

            Select Case mode
                Case Global.PrileRia.ETimeMode.Day
                    strMode = "白班"
                Case Global.PrileRia.ETimeMode.Night
                    strMode = "夜班"
            End Select

            Select Case status
                Case Global.PrileRia.ETimeStatus.OfficeTime
                    Return strMode & "正班"
                Case Global.PrileRia.ETimeStatus.OverTime
                    Return strMode & "加班"
            End Select
        Else
            Select Case status
                Case Global.PrileRia.ETimeStatus.OfficeTime
                    Return "上班时间"
                Case Global.PrileRia.ETimeStatus.OverTime
                    Return "加班时间"
            End Select
        End If

        Return "下班时间"
    End Function

    '是否区分白夜班
    Friend Shared Function HasNightTime() As Boolean
        ' Both the start and end settings need at least two '|' parts; without them there is a
        ' single shift.
        Dim s1() As String = gDictSysICProp.Txt("FCJYGDoGXStart").Split("|")
        Dim s2() As String = gDictSysICProp.Txt("FCJYGDoGXEnd").Split("|")

        Return s1.Length > 1 And s2.Length > 1
    End Function

    Friend Shared Function HasCloseTimeAutoPause() As Boolean
        Dim pauses As String = gDictSysICProp.Txt("FCJYGGXEndAutoPause")
        If pauses = "" Then
            Return False
        End If
        Dim index As Integer

        ' Returns True as soon as any '|' entry parses as a positive integer. An empty setting, or
        ' one with only zeros, gives False.
        For Each pause As String In pauses.Split("|")
            If Integer.TryParse(pause, index) Then
                If index > 0 Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    '获取当前时间的 状态，结束时间， 自动暂停设置项，及当前白夜班情况
    Public Shared Function GetWorkTimeStatus(ByRef mode As ETimeMode, ByVal now As Date, ByRef endSpan As TimeSpan, ByRef officeEndTime As Date, ByRef autoPause As Boolean) As ETimeStatus
        Dim strCJYGDoGXStart As String = gDictSysICProp.Txt("FCJYGDoGXStart") '= "07:20,08:00, 09:50,10:20 |  08:00,08:50 ,09:50,10:20"        '上班时间
        Dim strCJYGDoGXEnd As String = gDictSysICProp.Txt("FCJYGDoGXEnd") '= "11:35,12:35, 15:00,17:15  | 12:10,12:50,15:00,17:15"        '下班时间

        If String.IsNullOrEmpty(strCJYGDoGXStart) OrElse String.IsNullOrEmpty(strCJYGDoGXEnd) Then Return ETimeStatus.ClosingTime

        ' The shift is the last one whose first start time has passed, defaulting to Night, and
        ' unparsable starts are skipped. Example: with starts 07:20 and 20:00, 09:00 gives Day,
        ' 21:00 gives Night, and 06:00, before any start, gives Night.
        If mode = ETimeMode.Unknown Then
            mode = ETimeMode.Night
            '系统兼容 如果白夜班未定，则求出此时是白班还是夜班，否则可能查找过久。
            Dim ss() As String = strCJYGDoGXStart.Split("|")
            For j As Int32 = 0 To ss.Length - 1
                Dim parts() As String = ss(j).Split(",")
                Dim d As Date
                If DateUtil.TryParse(parts(0), "H:mm", d) Then
                    If now > d Then '如果现在时间大于上班时间，则是此班次
                        mode = CType(j + 1, Global.PrileRia.ETimeMode)
                        'PrileRia.ETimeMode.Day  =1    PrileRia.ETimeMode.Night  =2
                        If mode = PrileRia.ETimeMode.Night Then
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                End If

            Next
        End If

        Dim pause_s As String = gDictSysICProp.Txt("FCJYGGXEndAutoPause")    '"1|2|3|4 | 1" '下班时间 0 - 0.5 小时内暂停  或者 下班时间 0-0.5小时内暂停30分钟
        ' A negative index means no window has ended, so the result is False. An index past the
        ' list falls back to the first entry. Example: with "1|0|1", index 1 gives False and index
        ' 5 gives True.
        Dim Set_AutoPause As Func(Of Integer, Boolean) = _
        Function(index As Integer) As Boolean
            If index < 0 Then Return False
            Dim ss() As String = pause_s.Split("|")
            Dim s_ As String
            If index < ss.Length Then
                s_ = ss(index)
            Else
                s_ = ss(0)
            End If
            Return Val(s_) > 0

        End Function

        ' A ByRef parameter cannot be used inside a lambda, so the resolved shift is copied into a
        ' local that get_range captures.
        Dim curMode As ETimeMode = mode
        'get_range 根据是白班还是夜班 获取对应的时间范围
        Dim get_range As Func(Of String, String) = _
        Function(range_s As String) As String
            Dim ss() As String = range_s.Split("|")
            If ss.Length = 1 Then Return ss(0)
            If ss.Length < 2 Then
                Return Nothing
            Else
                Select Case curMode
                    Case PrileRia.ETimeMode.Day
                        Return ss(0)
                    Case PrileRia.ETimeMode.Night
                        Return ss(1)
                End Select
            End If
            Return Nothing
        End Function

        ' Rolls the second time to the next day when it is earlier than the first, so a window
        ' from 22:00 to 06:00 ends after it starts.
        Dim set_next_day As Func(Of Date, Date, Date) = Function(d1 As Date, d2 As Date) As Date
                                                            If d1 > d2 Then Return d2.AddDays(1)
                                                            Return d2
                                                        End Function

        Dim s1 As String = get_range(strCJYGDoGXStart)
        Dim s2 As String = get_range(strCJYGDoGXEnd)
        If s1 Is Nothing Or s2 Is Nothing Then Return ETimeStatus.ClosingTime
        Dim f2 As Func(Of String, Date()) = _
        Function(time As String) As Date()
            ' Missing second or third times repeat the previous one, so three dates are always
            ' returned, each rolled past midnight if it falls before the one before it. Any
            ' unparsable time turns the whole list into Nothing.
            Dim s() As String = time.Split(",")
            Dim d1, d2, d3 As Date
            Dim res1 As Boolean = DateUtil.TryParse(s(0), "H:mm", d1)
            Dim res2 As Boolean = True
            Dim res3 As Boolean = True
            If s.Length > 1 Then
                res2 = DateUtil.TryParse(s(1), "H:mm", d2)
            Else
                d2 = d1  '08,  无2/
                d3 = d1
            End If
            If s.Length > 2 Then
                res3 = DateUtil.TryParse(s(2), "H:mm", d3)
            Else
                d3 = d2
            End If
            If res1 And res2 And res3 Then
                d2 = set_next_day(d1, d2)
                d3 = set_next_day(d2, d3)
                Return {d1, d2, d3}
            Else
                Return Nothing
            End If
        End Function

        Dim ss1() As Date = f2(s1)
        Dim ss2() As Date = f2(s2)
        If ss1 Is Nothing Or ss2 Is Nothing Then Return ETimeStatus.ClosingTime  '系统兼容 如果设置不在开始 结束时间范围，考虑作为结束时间
        Dim i As Int32
        ' length is therefore always 2. Each start opens 15 minutes early and each end rolls past
        ' midnight if it is earlier; for example, start 07:20 and end 11:35 give a window from
        ' 07:05 to 11:35.
        Dim length As Int32 = ss1.Length - 1 '如果未设第三段，
        Const work_start_timeSpan As Int32 = 15 '上班时间开始时间，可提前 15分钟打卡 考虑到中医生调整时间
        For i = 0 To length
            '设定最迟的 ss2 时间
            ss2(i) = set_next_day(ss1(i), ss2(i))
            '上班时间
            ss1(i) = ss1(i).AddMinutes(-work_start_timeSpan)
        Next
        '当现在时间大于上班时间、小于下班时间判断是不是上班时间
        Dim lastPauseIndex As Int32 = -1
        Dim workSpan As TimeSpan
        ' Inside the window, workSpan gets the remaining time and lastPauseIndex is cleared. Past
        ' its end, lastPauseIndex records the window. A time before a window that ends on a later
        ' date retries the window one day earlier, which covers the early hours of an overnight
        ' shift.
        Dim get_work_status As Func(Of Date, Date, Date, Int32, Boolean) = _
        Function(start_t As Date, time As Date, end_t As Date, PauseIndex As Int32) As Boolean
            If start_t <= time Then
                If time <= end_t Then
                    lastPauseIndex = -1
                    workSpan = end_t - time
                    Return True
                Else
                    lastPauseIndex = PauseIndex
                End If
            ElseIf time.Date < end_t.Date Then
                '比如当前9.18 18:20分, 8.18 18:10  ～ 9.1 18:20, 开始时间改为 8.17:18:10, end_t 改为 8.31 18:20进行判断
                '那凌晨的情况就进入 inner_t 8.17 与 end_t 8.31比较
                Dim d11, d22 As Date
                d11 = DateUtil.AddDay(start_t, -1)
                d22 = DateUtil.AddDay(end_t, -1)
                Return get_work_status(d11, time, d22, PauseIndex)
            End If
            Return False

        End Function
        ' Steps an end back one day when it lies on a later date than now, so officeEndTime stays
        ' on now's date.
        Dim set_same_day As Func(Of Date, Date, Date) = Function(time As Date, end_t As Date) As Date
                                                            If time.Date < end_t.Date Then Return DateUtil.AddDay(end_t, -1)
                                                            Return end_t
                                                        End Function
        Dim bool As Boolean
        ' In the first window, the office end depends on the first auto-pause flag: with it on,
        ' the day ends at the first window's end; otherwise it ends at the second window's end,
        ' skipping the break. Example: windows 07:05–11:35 and 12:45–17:00 at 10:00 give endSpan
        ' 1:35 and an end of 11:35 or 17:00.
        bool = get_work_status(ss1(0), now, ss2(0), 0)
        If bool Then
            endSpan = workSpan
            officeEndTime = set_same_day(now, If(Set_AutoPause(0), ss2(0), ss2(1)))
            Return ETimeStatus.OfficeTime
        End If

        bool = get_work_status(ss1(1), now, ss2(1), 1)
        If bool Then
            endSpan = workSpan
            officeEndTime = set_same_day(now, ss2(1))
            Return ETimeStatus.OfficeTime
        End If

        ' Only the third window counts as overtime. With two times configured, it duplicates the
        ' second window, so it is never reached.
        bool = get_work_status(ss1(2), now, ss2(2), 2)
        If bool Then
            endSpan = workSpan
            officeEndTime = set_same_day(now, ss2(2))
            Return ETimeStatus.OverTime
        End If
        ' Only closing time updates autoPause. Example: at 12:00 with the windows above, the first
        ' window has ended and the second has not started, so lastPauseIndex is 0 and the first
        ' flag decides.
        autoPause = Set_AutoPause(lastPauseIndex)

        Return ETimeStatus.ClosingTime  '下班时间
    End Function

    Public Shared Function IsWorkEnd_IgnoreAutoPause(ByVal now As Date) As Boolean
        ' Returns True only on Sunday. Any other day gives False, whatever the end-time setting
        ' holds.
        If now.DayOfWeek = DayOfWeek.Sunday Then Return True

        Dim strCJYGDoGXEnd As String = gDictSysICProp.Txt("FCJYGDoGXEnd")
        Dim ss() As String = strCJYGDoGXEnd.Split("|")

        If ss.Length > 1 Then
            Dim s1 As String = ss(1)
            Dim ss2() As String = s1.Split(",")
            If ss2.Length > 1 Then
                Dim s2 As String = ss2(1)
                Dim x As Date

                If DateUtil.TryParse(s2, "HH:mm", x) Then

                End If
            End If
        End If

        Return False
    End Function

End Class
