''' <summary>
''' Contract for computing a run's date window, finding a month's last day, and parsing a selected
''' date string.
''' </summary>
Public Interface IDateRangeLoader

    Function GetDateRange(parameterDate As DateTime?, runningInMonthEndMode As Boolean, useCurrentMonth As Boolean) As DateRange
    Function GetEndDateOfMonth(startDate As DateTime) As DateTime
    Function ParseSelectedDate(format As String, selectedDate As String) As DateTime?
End Interface
