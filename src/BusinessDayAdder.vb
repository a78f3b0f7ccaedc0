''' <summary>
''' Moves a date by the given count of weekdays, skipping Saturdays and Sundays, backward when the
''' count is negative; a zero count returns the date unchanged.
''' </summary>
Friend Class BusinessDayAdder

    Public Function AddBusinessDays(startDate As DateTime, days As Integer) As DateTime
        Dim sign = Math.Sign(days)
        Dim unsignedDays = Math.Abs(days)
        For i As Integer = 0 To unsignedDays - 1
            ' The loop always steps at least once per counted day, so Friday plus one passes
            ' Saturday and Sunday and stops at Monday.
            Do
                startDate = startDate.AddDays(sign)
            Loop While startDate.DayOfWeek = DayOfWeek.Saturday OrElse startDate.DayOfWeek = DayOfWeek.Sunday
        Next i
        Return startDate
    End Function
End Class
