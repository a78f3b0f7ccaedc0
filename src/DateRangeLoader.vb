' Works out which dates a task run covers and parses a user-chosen date, with no state kept
' between calls. GetDateRange anchors a missing date to a Friday, then builds a seven-day or
' month-bounded window, using GetEndDateOfMonth for month boundaries.
Imports System.Globalization

Friend Class DateRangeLoader
    Implements IDateRangeLoader

    Public Function GetDateRange(parameterDate As DateTime?, runningInMonthEndMode As Boolean, useCurrentMonth As Boolean) As DateRange Implements IDateRangeLoader.GetDateRange
        Dim endDate = DateTime.MinValue
        Dim startDate = If(parameterDate Is Nothing, DateTime.MinValue, parameterDate.Value)
        ' A missing date or MinValue picks the Friday on or before last month's final day in
        ' month-end mode, else on or before the date a week ago.
        If startDate = DateTime.MinValue Then
            Dim referenceDate = If(runningInMonthEndMode, GetEndDateOfMonth(Now.Date.AddMonths(-1)), Now.Date.AddDays(-7))
            Dim dayOfWeek = CInt(referenceDate.DayOfWeek)
            ' Sunday is 0 and Friday 5, so Saturday steps back 1, Sunday 2 and Wednesday 3+2=5
            ' days, each landing on a Friday.
            If dayOfWeek >= System.DayOfWeek.Friday Then
                startDate = referenceDate.AddDays(-(dayOfWeek - System.DayOfWeek.Friday)) 'last friday
            Else
                startDate = referenceDate.AddDays(-(dayOfWeek + 2)) 'prev. friday
            End If
        End If
        If runningInMonthEndMode Then
            If useCurrentMonth Then
                endDate = GetEndDateOfMonth(startDate).AddDays(1)
            Else
                ' Default runs end the day after the anchor Friday, while a given date ends on the
                ' first day of its own month; either way the window is the seven days before that
                ' end.
                If parameterDate Is Nothing Then
                    endDate = startDate.AddDays(1)
                Else
                    endDate = GetEndDateOfMonth(startDate.AddMonths(-1)).AddDays(1)
                End If
                startDate = endDate.AddDays(-7)
            End If
        Else
            endDate = startDate.AddDays(7)
        End If

        Return New DateRange(startDate, endDate)
    End Function

    Public Function GetEndDateOfMonth(startDate As DateTime) As DateTime Implements IDateRangeLoader.GetEndDateOfMonth
        ' Time of day is dropped, and the day is the month's last, e.g. 29 for a leap-year
        ' February.
        Return New DateTime(startDate.Year, startDate.Month, DateTime.DaysInMonth(startDate.Year, startDate.Month))
    End Function

    Public Function ParseSelectedDate(format As String, selectedDate As String) As DateTime? Implements IDateRangeLoader.ParseSelectedDate
        Dim parsedDate As DateTime

        ' Whitespace-only text means no date was chosen. The parse gets the untrimmed text and
        ' returns Nothing on any mismatch rather than throwing.
        If String.IsNullOrEmpty(selectedDate.Trim()) Then
            Return Nothing
        End If
        If DateTime.TryParseExact(selectedDate, format, CultureInfo.InvariantCulture, DateTimeStyles.None, parsedDate) Then
            Return parsedDate
        End If
        Return Nothing
    End Function
End Class
