''' <summary>
''' Contract for checking that a month-end business-day setting is usable and deciding whether an
''' extract should run for a given window and run date.
''' </summary>
Public Interface ITaskRunCheck

    Function HasValidBusinessDaysAfterMonthEndValue(runningInMonthEndMode As Boolean, value As String) As Boolean
    Function ShouldExtractRun(runningInMonthEndMode As Boolean, dateLoader As IDateRangeLoader, hasSelectedDate As Boolean, startDate As DateTime, endDate As DateTime,
                              currentRunDate As DateTime, daysAfterMonthEnd As Integer, allowFullWeek As Boolean) As Boolean
End Interface
