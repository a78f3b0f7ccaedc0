' Gives month-end tasks one-call access to circuit loading, date-range helpers, run checks and
' business-day arithmetic. Each method creates a fresh helper and delegates to it, so nothing
' carries between calls. ParseSelectedDate returns the nullable date that GetDateRange accepts,
' and that range's dates are what ShouldExtractRun takes.
Imports System.Collections.Generic

Public MustInherit Class ProcessTaskMonthEnd

    Inherits ProcessTask

    ''' <summary>
    ''' Opens a new DCEngine on every call, and disposes it before returning.
    ''' </summary>
    Public Function LoadCircuits(connectionInfo As Vista.Data.ConnectionInfo) As IEnumerable(Of Circuit)
        ' Using disposes the loader's engine even when the query throws.
        Using loader = New CircuitLoader(connectionInfo)
            Return loader.LoadCircuits()
        End Using
    End Function
    Public Function GetDateRange(startDate As DateTime?, runningInMonthEndMode As Boolean, useCurrentMonth As Boolean) As DateRange
        Dim loader = New DateRangeLoader()
        Return loader.GetDateRange(startDate, runningInMonthEndMode, useCurrentMonth)
    End Function
    Public Function ParseSelectedDate(format As String, selectedDate As String) As DateTime?
        Dim loader = New DateRangeLoader()
        Return loader.ParseSelectedDate(format, selectedDate)
    End Function
    Public Function GetEndDateOfMonth(startDate As DateTime) As DateTime
        Dim loader = New DateRangeLoader()
        Return loader.GetEndDateOfMonth(startDate)
    End Function
    Public Function ShouldExtractRun(runningInMonthEndMode As Boolean, hasSelectedDate As Boolean, startDate As DateTime, endDate As DateTime, currentRunDate As DateTime,
                                     daysAfterMonthEnd As Integer, allowFullWeek As Boolean) As Boolean
        Dim check = New TaskRunCheck()
        Dim loader = New DateRangeLoader()
        ' A concrete DateRangeLoader is passed so the check can find the month end of startDate.
        Return check.ShouldExtractRun(runningInMonthEndMode, loader, hasSelectedDate, startDate, endDate, currentRunDate, daysAfterMonthEnd, allowFullWeek)
    End Function
    Public Function HasValidBusinessDaysAfterMonthEndValue(runningInMonthEndMode As Boolean, value As String) As Boolean
        Dim check = New TaskRunCheck()
        Return check.HasValidBusinessDaysAfterMonthEndValue(runningInMonthEndMode, value)
    End Function

    Public Function AddBusinessDays(startDate As DateTime, days As Integer) As DateTime
        Dim adder = New BusinessDayAdder()
        Return adder.AddBusinessDays(startDate, days)
    End Function
End Class
