''' <summary>
''' Decides whether a run may go ahead, and outside month-end mode both checks pass unconditionally.
''' In month-end mode the business-day setting must be non-blank text that Int32.TryParse accepts.
''' ShouldExtractRun rejects a window of seven or more days unless allowFullWeek is set. Without a
''' selected date, the run date must also equal the month end of startDate plus daysAfterMonthEnd
''' weekdays, compared by date only. For example, a month ending on a Friday with 2 days expects a
''' Tuesday.
''' </summary>
Friend Class TaskRunCheck
    Implements ITaskRunCheck

    Public Function HasValidBusinessDaysAfterMonthEndValue(runningInMonthEndMode As Boolean, value As String) As Boolean Implements ITaskRunCheck.HasValidBusinessDaysAfterMonthEndValue
        Dim validDaysAfterMEnd As Integer
        If runningInMonthEndMode Then
            If value Is Nothing OrElse String.IsNullOrEmpty(value.Trim()) OrElse Not Int32.TryParse(value, validDaysAfterMEnd) Then
                Return False
            End If
        End If
        Return True
    End Function
    Public Function ShouldExtractRun(runningInMonthEndMode As Boolean, dateLoader As IDateRangeLoader, hasSelectedDate As Boolean, startDate As DateTime,
                                     endDate As DateTime, currentRunDate As DateTime, daysAfterMonthEnd As Integer, allowFullWeek As Boolean) As Boolean Implements ITaskRunCheck.ShouldExtractRun
        If Not runningInMonthEndMode Then
            Return True
        End If
        If Not allowFullWeek Then
            If endDate.Subtract(startDate).TotalDays >= 7 Then
                Return False
            End If
        End If
        If Not hasSelectedDate Then
            Dim adder = New BusinessDayAdder()
            Dim expectedRunDate = adder.AddBusinessDays(dateLoader.GetEndDateOfMonth(startDate), daysAfterMonthEnd)
            If currentRunDate.Date <> expectedRunDate.Date Then
                Return False
            End If
        End If
        Return True
    End Function
End Class
